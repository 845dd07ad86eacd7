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

		public enum CalibLoadStoreResults {
        	LOAD_CALIB_INVALID_FILE_TYPE     = 0x0004,
	        LOAD_CALIB_INVALID_CAM_IMAGE     = 0x0002,
	        LOAD_CALIB_INVALID_FILENAME      = 0x0001,
	        OK                               = 0x0000
        }

	}	// Class CalibLoadStore
}
