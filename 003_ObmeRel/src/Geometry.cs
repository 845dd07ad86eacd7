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


		//////////////////////////////////////////////////////////////////////////////
		// Method: PointLine()
		// Task:   The foot of the perpendicular from a point to the line through two
		//         points (one per row of dLine); returns nonzero if they coincide
		//////////////////////////////////////////////////////////////////////////////
		public int PointLine (double[] dPoint, double[,] dLine, double[] dResult) {
			double dx = dLine[1, 0] - dLine[0, 0], dy = dLine[1, 1] - dLine[0, 1];
			double dLen2 = dx * dx + dy * dy;
			if (dLen2 == 0) return -1;
			double t = ((dPoint[0] - dLine[0, 0]) * dx + (dPoint[1] - dLine[0, 1]) * dy) / dLen2;
			dResult[0] = dLine[0, 0] + t * dx;
			dResult[1] = dLine[0, 1] + t * dy;
			return 0;
		}

		//////////////////////////////////////////////////////////////////////////////
		// Method: LineLineIntersect()
		// Task:   Where the lines through two points each cross; 1 if they do, 0 if parallel
		//////////////////////////////////////////////////////////////////////////////
		public int LineLineIntersect (double[,] dLine1, double[,] dLine2, double[] dResult) {
			double x1 = dLine1[0, 0], y1 = dLine1[0, 1], x2 = dLine1[1, 0], y2 = dLine1[1, 1];
			double x3 = dLine2[0, 0], y3 = dLine2[0, 1], x4 = dLine2[1, 0], y4 = dLine2[1, 1];
			double d = (x1 - x2) * (y3 - y4) - (y1 - y2) * (x3 - x4);
			if (System.Math.Abs (d) < 1e-12) return 0;
			double a = x1 * y2 - y1 * x2, b = x3 * y4 - y3 * x4;
			dResult[0] = (a * (x3 - x4) - (x1 - x2) * b) / d;
			dResult[1] = (a * (y3 - y4) - (y1 - y2) * b) / d;
			return 1;
		}

#endregion
	} // class Geometry
}
