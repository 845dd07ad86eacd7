namespace ObmeRel {
	public class Geometry {
		public Geometry() {}
#region Helper_Functions


		//////////////////////////////////////////////////////////////////////////////
		// Method: StandardDeviation()
		// Task:   Calculates the statistical standard deviation of the input samples
		//
		//////////////////////////////////////////////////////////////////////////////
		public double StandardDeviation (double dSum, double dSumSq, 
															int iNumSamples) {
			// The native routine works from running sums, so callers accumulate the sum and sum of
			// squares instead of passing the samples themselves.
			return (Module1.vsStandardDeviation (dSum, dSumSq, iNumSamples));
		}


#endregion
	} // class Geometry
}
