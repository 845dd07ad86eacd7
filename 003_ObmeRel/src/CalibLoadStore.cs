namespace ObmeRel {
	using System.Runtime.InteropServices;


	// CalibLoadStore class
	//
	// Comments:  Everything is public so the default COM become Wizard
	//             and not class, which have limited interface
	public class CalibLoadStore
	{
		/// <summary>
		/// Set from native load or store results; the values below are bits and may combine.
		/// </summary>
		public CalibLoadStoreResults iResultFlags;

		public CalibLoadStore() {}	// end CalibLoadStore constructor

		/// <summary>
		/// The raw flags are handed to the native message lookup for the load/store tool and the
		/// ANSI text is copied into a managed string.
		/// </summary>
		public string ErrorString ()
		{	return (Marshal.PtrToStringAnsi(Module1.vsErrorCString 
			                          (VisionSystem.PV_VSCALIBLOADSTORE, 
			                          (int) iResultFlags)));
		}

		/// <summary>Gives the image the calibration kept in the file.</summary>
		public unsafe int LoadCalib (long oCamImage, string pcFileName)
		{
			iResultFlags = (CalibLoadStoreResults) Module1.vsLoadCalib ((void*) oCamImage, pcFileName);
			return iResultFlags == CalibLoadStoreResults.OK ? 0 : -1;
		}

		/// <summary>Keeps the image's calibration in the file.</summary>
		public unsafe int SaveCalib (long oCamImage, string pcFileName)
		{
			iResultFlags = (CalibLoadStoreResults) Module1.vsSaveCalib ((void*) oCamImage, pcFileName);
			return iResultFlags == CalibLoadStoreResults.OK ? 0 : -1;
		}

		public enum CalibLoadStoreResults {
        	LOAD_CALIB_INVALID_FILE_TYPE     = 0x0004,
	        LOAD_CALIB_INVALID_CAM_IMAGE     = 0x0002,
	        LOAD_CALIB_INVALID_FILENAME      = 0x0001,
	        OK                               = 0x0000
        }

	}	// Class CalibLoadStore
}
