/*
 * Holds the input points and result fields of a line fit; the constructor sizes the point buffer
 * and starts the point count at that capacity.
 */
namespace ObmeRel {
	public class LinearLeastSquares {
		private int _lNumMaxPoints;
		public int lNumPoints;
		public double[,] dPoints;
		public double dNominalAngle;
		public double[] dFoundPoint;
		public double dFoundAngle;
		public double dFoundRMS;
		public double dFoundMaxDev;

		public LinearLeastSquares (int lNumMaxPoints) {
			_lNumMaxPoints = lNumMaxPoints;
			lNumPoints = lNumMaxPoints;
			// One row per point, with two coordinates in each row.
			dPoints = new double[lNumMaxPoints,2];
			dFoundPoint = new double[2];
		}
	} // class definition
}
