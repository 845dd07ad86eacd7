namespace ObmeRel
{
	using System;
	using System.Runtime.InteropServices;


	// TargetCalibrate class
	//
	// Comments:  Everything is public so the default COM become Wizard and not class,
	//    which have limited interface

	public class TargetCalibrate
	{
		/// <summary>
		/// Stored as a 64-bit long so the native image pointer fits whatever the platform pointer
		/// size.
		/// </summary>
		public long _oCamImage;	// vsCamImage pointer, long on VC
		public int iThreshold;
		public int yDarkSquares;
		public int iMinBlobArea;
		public vbVsToolRect tToolRect;
		public double dSquareSize;
		public double dSquareSpacing;
		public double dFilterDistFraction;
		public int yDrawGraphics;
		public double RMS;
		public double MaxError;
		public int NumCornersFound;
		public int NumCornersUsed;
		/// <summary>
		/// Holds one or more ResultFlags bits set by the native tool; zero means success.
		/// </summary>
		public ResultFlags iResultFlags;

		public TargetCalibrate (long oCamImage)
		{
			_oCamImage = oCamImage;
			iThreshold = -1;
			yDarkSquares = 1;
			iMinBlobArea = 20;
			dSquareSize = 1;
			dSquareSpacing = 2;
			dFilterDistFraction = 0.25;
			tToolRect.dCenter = new double[2];
		}

		/// <summary>
		/// Finds the target's squares in the tool rect and calibrates the image from them: the
		/// square centres lie on a grid of dSquareSpacing mm.
		/// </summary>
		public unsafe int SquaresCalibrate ()
		{
			int iUsed, iFound;
			double dRms, dMax;
			iResultFlags = (ResultFlags) Module1.vsSquaresCalibrate ((void*) _oCamImage, VsNRect.From (tToolRect), iThreshold,
				yDarkSquares != 0, iMinBlobArea, dSquareSpacing, yDrawGraphics != 0, out iFound, out iUsed, out dRms, out dMax);
			NumCornersFound = iFound;
			NumCornersUsed = iUsed;
			RMS = dRms;
			MaxError = dMax;
			return iResultFlags == ResultFlags.OK ? 0 : -1;
		}

		/// <summary>
		/// Passes the raw flag value to the native lookup and converts the returned ANSI C string;
		/// the text depends on the native table for this tool.
		/// </summary>
		public string ErrorString ()
		{	return (Marshal.PtrToStringAnsi(Module1.vsErrorCString (VisionSystem.PV_VSTARGETCALIBRATE, (int)iResultFlags)));
		}

   	    
        /// <summary>
        /// Each failure is a distinct bit, so values may be combined; test with a bitwise AND
        /// rather than equality.
        /// </summary>
        public enum  ResultFlags
        {
	        OK = 0,
	        TCALIB_INVALID_PARAMETER         = 0x0100,   // Problem with a parameter
	        TCALIB_INVALID_ACQUISITION       = 0x0080,   // Camera failed or a supporting tool failed
	        TCALIB_ALLOC_FAILED              = 0x0040,   // Memory allocation failed - this is not usually recoverable
	        TCALIB_LOC_SQUARES_FAILED        = 0x0020,   // Could not locate squares within region of interest
	        TCALIB_CONNECTIVITY_FAILED       = 0x0010,   // Could not calculate neighbor connectivity between Squares
	        TCALIB_CIRCLE_NOT_FOUND          = 0x0008,   // No data found by the circle calibration routine
	        TCALIB_NO_BLOB_FOUND             = 0x0004,   // Target image contains no valid data
	        TCALIB_INVALID_TARGET_NUMBER     = 0x0002,   // Target number not between 0 and 3
	        TCALIB_INVALID_CAM_IMAGE         = 0x0001    // Corrupt Cam Image
        }

	}			// Class definition
}
