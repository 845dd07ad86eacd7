namespace ObmeRel
{
	// Calibrate class
	//
	// Calibrates a camera image from point pairs: dImagePts (pixels) and dWorldPts (mm), one row
	// per point. With no points, DoIt erases the image's calibration.
	public class Calibrate
	{
		private long _oCamImage;
		private int _iNumPts;
		public double[,] dImagePts;
		public double[,] dWorldPts;
		public double dRMS;

		public Calibrate (long oCamImage, int iNumPts)
		{
			_oCamImage = oCamImage;
			_iNumPts = iNumPts;
			dImagePts = new double[iNumPts, 2];
			dWorldPts = new double[iNumPts, 2];
		}

		public unsafe int DoIt ()
		{
			return Module1.vsCalibrate ((void*) _oCamImage, dImagePts, dWorldPts, _iNumPts, out dRMS);
		}
	}
}
