/*
 * Owns a native vision environment for one kind of acquisition hardware, plus the display window
 * that shows images. The constructor creates the environment from a hardware code and a camera
 * list. ConnectDisplay binds a window to an image, after which Display, RedoDisplay and the static
 * mterminate act on that display. EnvironInfo reads and writes the environment's camera settings
 * through native calls that fill or read the object itself. ReleaseEnvironment and Dispose free
 * the environment only once, and ErrorString turns result flags into text.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public partial class VisionEnviron : IDisposable
    {
        /// <summary>
        /// Pointer and numeric copies of one handle; ReleaseEnvironment clears both together.
        /// </summary>
        private unsafe void* _oVisionEnv;
        public Int64 oVisionEnv;
        /// <summary>
        /// Set by ConnectDisplay; it is null before that call or when the connect failed.
        /// RedoDisplay uses it.
        /// </summary>
        private unsafe CDisplayWnd* m_ptDisplayWnd;
        private static unsafe CMsgWnd* m_ptMsgWnd;
        public ResultFlags iResultFlags;
        /// <summary>
        /// Values 32 to 51 are whole codes, not bits, and they overlap the bit flags: 49 (0x31)
        /// contains the 0x01 and 0x10 bits. Read them by equality, not by masking.
        /// </summary>
        public enum ResultFlags
        {
            OK = 0,
            ACQUIRE_LIVE_RUNNING = 0x100000,
            ACQUIRE_CLIPPED = 0x080000,
            ACQUIRE_NEVER_ACQUIRED = 0x040000,
            ACQUIRE_REALLOCATION = 0x020000,
            ACQUIRE_NO_CAMERA = 0x008000,
            ACQUIRE_IPORT_STRUCT_INVALID = 0x004000,
            ACQUIRE_TRIGGER_WHILE_ACTIVE = 0x002000,
            ACQUIRE_INVALID_INPUT_CHANNELS = 0x001000,
            ACQUIRE_INCOMPATIBLE_CAM_IMAGES = 0x000800,
            ACQUIRE_ALLOCATION_FAILED = 0x000400,
            ACQUIRE_WAIT_FOR_LIVE = 0x000200,
            ACQUIRE_INVALID_VISION_OBJECT = 0x000100,
            ACQUIRE_NOT_ASYNC_TRIGGER = 0x000080,
            ACQUIRE_TIMED_OUT = 0x000040,
            ACQUIRE_DIRECT_SHOW_STREAM_DEVICE_ONESHOT_DISABLE_FAILED = 51,
            ACQUIRE_DIRECT_SHOW_STREAM_DEVICE_ONESHOT_ENABLE_FAILED = 50,
            ACQUIRE_DIRECT_SHOW_STREAM_DEVICE_STOP_FAILED = 49,
            ACQUIRE_DIRECT_SHOW_STREAM_DEVICE_RUN_FAILED = 48,
            ACQUIRE_DIRECT_SHOW_SET_MODE_FAILED = 46,
            ACQUIRE_DIRECT_SHOW_FRAME_RESET_EVENT_FAILED = 45,
            ACQUIRE_DIRECT_SHOW_SET_SW_TRIGGER_FAILED = 44,
            ACQUIRE_DIRECT_SHOW_SET_HW_TRIGGER_FAILED = 43,
            ACQUIRE_DIRECT_SHOW_DEVICE_NOT_OPEN = 42,
            ACQUIRE_DIRECT_SHOW_PROPERTY_ASSERTING_ACQUIRE_FAILED = 41,
            ACQUIRE_DIRECT_SHOW_SET_DEVICE_PROPERTY_FAILED = 40,
            ACQUIRE_DIRECT_SHOW_OPEN_DEVICED_FAILED = 39,
            ACQUIRE_DIRECT_SHOW_RESOLUTION_NOT_USABLE = 38,
            ACQUIRE_DIRECT_SHOW_BAD_SELECTED_RESOLUTION = 37,
            ACQUIRE_DIRECT_SHOW_LIVE_ACQUIRE_STOP_TIMED_OUT = 36,
            ACQUIRE_DIRECT_SHOW_COPY_IMAGE_FAILED = 35,
            ACQUIRE_DIRECT_SHOW_TRIGGERED_TIME_OUT = 34,
            ACQUIRE_DIRECT_SHOW_ERROR_TYPE1 = 33,
            ACQUIRE_DIRECT_SHOW_ERROR = 32,
            ACQUIRE_INVALID_WAIT = 0x000010,
            ACQUIRE_INVALID_ACQ_OBJECT = 0x000008,
            ACQUIRE_STOP_LIVE_FAILED = 0x000004,
            ACQUIRE_DEVICE_NOT_SUPPORTED = 0x000002,
            ACQUIRE_INVALID_CAM_IMAGE = 0x000001,
        }

        /// <summary>
        /// Opens the camera environment of the hardware; sUserConfig lists the cameras to use.
        /// </summary>
        public unsafe VisionEnviron(AcquireHardware eAcquireHardware, string sUserConfig)
        {
            // The enum's number is passed, so an alias sends its primary's code and
            // ACQUIRE_NO_SELECTION sends -1.
            oVisionEnv = Module1.vsCreateEnvironment((int)eAcquireHardware, sUserConfig);
            _oVisionEnv = (void*)oVisionEnv;
        }

        public unsafe void ReleaseEnvironment()
        {
            // Only a nonzero handle is released, and both copies are zeroed afterwards, so a
            // second call, or Dispose after an explicit release, does nothing.
            if (oVisionEnv != 0)
            {
                Module1.vsReleaseEnvironment(oVisionEnv);
            }
            oVisionEnv = 0;
            _oVisionEnv = null;
        }

        /// <summary>Shows the image in the window (a control's handle) from now on; 0 when connected.</summary>
        public unsafe int ConnectDisplay(Int64 hWnd, Int64 oCamImage, int iWidth, int iHeight)
        {
            // A null window means failure: iResultFlags becomes ACQUIRE_INVALID_VISION_OBJECT and
            // -1 is returned. Otherwise the flags are reset to OK.
            m_ptDisplayWnd = VsDisplay.Connect(hWnd, (void*)oCamImage);
            iResultFlags = m_ptDisplayWnd == null ? ResultFlags.ACQUIRE_INVALID_VISION_OBJECT : ResultFlags.OK;
            return m_ptDisplayWnd == null ? -1 : 0;
        }

        /// <summary>Shows the image in the connected window, with the graphics the tools drew on it.</summary>
        public unsafe int Display(Int64 oCamImage, int iWindow, int yRedraw)
        {
            // An unknown handle is refused with -1 and ACQUIRE_INVALID_CAM_IMAGE before anything
            // is shown.
            if (!VsImages.IsImage((void*)oCamImage))
            {
                iResultFlags = ResultFlags.ACQUIRE_INVALID_CAM_IMAGE;
                return -1;
            }
            VsDisplay.Show((void*)oCamImage);
            return 0;
        }

        public static void minitialize()
        {
        }

        /// <summary>Ends the library's work: live acquisition stops and the display is released.</summary>
        public static unsafe void mterminate()
        {
            VsDisplay.Disconnect();
        }

        public unsafe void RedoDisplay()
        {
            CDisplayWndBase* _oDisplayWndBase;
            // Uses the window that ConnectDisplay stored, passed as its base type.
            _oDisplayWndBase = (CDisplayWndBase*)m_ptDisplayWnd;
            vsRedoDisplay(_oDisplayWndBase);
        }

        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            // Uses the same fixed code as CamImage.ErrorString, and the acquire flags here share
            // CamImage's values.
            _pcTemp = vsErrorCString(572527156, (int)iResultFlags);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }

        public int AttachThread()
        {
            int AttachThread;
            AttachThread = vsAttachThread();
            return AttachThread;
        }

        public unsafe int DetachThread()
        {
            int DetachThread;
            DetachThread = vsDetachThread(0L);
            return DetachThread;
        }

        public enum STATE
        {
            ON = -1,
            OFF = 0
        }

        /// <summary>Index of a camera property in VsDirectShowCameras.tProperties.</summary>
        public enum DsPropertyList
        {
            Brightness = 0, Contrast = 1, Hue = 2, Saturation = 3, Sharpness = 4, Gamma = 5, ColorEnable = 6,
            WhiteBalance = 7, BacklightCompensation = 8, Gain = 9, Exposure = 10, PixelClock = 11
        }

        /// <summary>
        /// Aliases fold many camera names onto five hardware codes plus NONE. ACQUIRE_NO_SELECTION
        /// and NoSelected (-1) are outside the primary codes.
        /// </summary>
        public enum AcquireHardware
        {
            ACQUIRE_NONE = 3100,
            ACQUIRE_UEYE = 3009,
            ACQUIRE_DIRECT_SHOW = 3008,
            ACQUIRE_GENIE = 3007,
            ACQUIRE_TAG = 3006,
            ACQUIRE_IPORT = 3005,
            // Other names the callers use for the values above.
            ACQUIRE_NO_SELECTION = -1, NoSelected = -1, VsMindVision = ACQUIRE_DIRECT_SHOW, VsGenieUsb = ACQUIRE_DIRECT_SHOW, VsDalsa = ACQUIRE_GENIE, VsGenie = ACQUIRE_GENIE, VsUeye = ACQUIRE_UEYE, DirectShow = ACQUIRE_DIRECT_SHOW, ITEC_PULSESTICK = ACQUIRE_DIRECT_SHOW, ACQ_HARDWARE_DS = ACQUIRE_DIRECT_SHOW, AVT = ACQUIRE_DIRECT_SHOW, DIRECT_SHOW = ACQUIRE_DIRECT_SHOW, USBWebCamera = ACQUIRE_DIRECT_SHOW, IDS_uEye = ACQUIRE_UEYE, QV_PULSESTEAK_500 = ACQUIRE_UEYE, UEYE = ACQUIRE_UEYE, ACQ_HARDWARE_UEYE = ACQUIRE_UEYE, UEYE_USB = ACQUIRE_UEYE, UeyeWebCamera = ACQUIRE_UEYE, Dalsa_Genie = ACQUIRE_GENIE, AVT_GIGE = ACQUIRE_GENIE, ACQUIRE_GENIE_DALSA = ACQUIRE_GENIE, ACQ_HARDWARE_TVG = ACQUIRE_GENIE, DALSA8X = ACQUIRE_GENIE, COHU = ACQUIRE_GENIE, cnGenie = ACQUIRE_GENIE, FrameGrabberDalsa = ACQUIRE_GENIE, ESP300Plus = ACQUIRE_IPORT, cnIport = ACQUIRE_IPORT, iPORT = ACQUIRE_IPORT, VnIWlrdrwd = ACQUIRE_IPORT, TimeDelay = ACQUIRE_TAG, DALSA4X = ACQUIRE_TAG, VnMWlrdrwd = ACQUIRE_TAG, VnPWlrdrwd = ACQUIRE_TAG, DO_NOTHING = ACQUIRE_NONE, NONE = ACQUIRE_NONE, cnNone = ACQUIRE_NONE, NoHardware = ACQUIRE_NONE, Demo = ACQUIRE_NONE, ACQUIRE_DEMO = ACQUIRE_NONE, FullBuffer = ACQUIRE_NONE, VnPWpp1e = ACQUIRE_NONE
        }
        /// <summary>
        /// Managed mirror of the environment's settings: Inq has the native side fill this object
        /// and Set sends it back, so fields are edited between the two calls.
        /// </summary>
        public class EnvironInfo
        {
            private unsafe void* _oVisionEnv;

            /// <summary>
            /// Static, so every instance shares them.
            /// </summary>
            public static int iVersionMajor = 3;
            public static int iVersionMinor = 2;
            public static int iVersionTick = 0;

            public EnvironInfo(Int64 oVisionEnv)
            {
                unsafe
                {
                    _oVisionEnv = (void*)oVisionEnv;
                }
                // Allocated with two elements before Inq runs.
                iDefaultImageSize = new int[2];
            }

            /// <summary>Reads the environment: its hardware and the cameras it found.</summary>
            public unsafe int Inq()
            {
                return Module1.vsInqEnvironment((Int64)_oVisionEnv, this);
            }

            /// <summary>Writes the cameras' settings (enabled, properties, resolution) back to the environment.</summary>
            public unsafe int Set()
            {
                return Module1.vsSetEnvironment((Int64)_oVisionEnv, this);
            }

            public static string pcVersionString()
            {
                return "vs-4.0.0";
            }

            public int lMaxDynamicStackUsed;

            public AcquireHardware eAcquireHardware;
            public int eVDMDisplay;
            public int[] iDefaultImageSize;
            public Int64 oIM;

            public VsIPortDevice[] iPortDevice;
            public int iNumImagesToToss;

            public int iNumDSCamsDetected;
            public VsDirectShowCameras[] DirectShowCameras;
            public VsDSResolutions[] tResolutions;
            public VsDSProperties[] tProperties;

            public int iNumGenieCamsDetected;
            public VsGenieCameras[] GenieCameras;

            public int iNumUEyeCamsDetected;
            public VsUEyeCameras[] UEyeCameras;
            public VsUEyeResolutions[] ueyeResolutions;

            public VsUEyeProperties[] ueyeProperties;

            public VsUEyeAOI ueyeAOI;

            public int yDetachAttachGenieIfAcquireFailure;
            public int iReAttachGenieCount;

            public int iMaxLiveFrameRate;

            public int iAcquiresQueued;
            public int iAcquiresDone;

            public int yDrawGraphics;
            public int yDisplayColorImages;
            public DisplayType eDisplayType;
            public int iXWindowAlign;
            public int iYWindowAlign;
            public int iHOutputTiles;
            public int iVOutputTiles;

            public int yDynamic;

            /// <summary>
            /// Holds the same six numbers as the outer AcquireHardware without the aliases, so a
            /// cast between the two keeps the hardware.
            /// </summary>
            public enum AcquireHardware
            {
                ACQUIRE_NONE = 3100,
                ACQUIRE_UEYE = 3009,
                ACQUIRE_DIRECT_SHOW = 3008,
                ACQUIRE_GENIE = 3007,
                ACQUIRE_TAG = 3006,
                ACQUIRE_IPORT = 3005
            }

            /// <summary>
            /// Two sets of names share 0 to 5 (DISPLAY_CUSTOM_LUT and DISPLAY_VGA_1024X1024 are
            /// both 5, for example). A value cannot tell which set it came from, and ToString may
            /// return either name.
            /// </summary>
            public enum DisplayType
            {
                DISPLAY_CUSTOM_LUT = 5,
                DISPLAY_ZERO = 4,
                DISPLAY_SATURATED = 3,
                DISPLAY_DYNAMIC_BINARY = 2,
                DISPLAY_BINARY = 1,
                DISPLAY_GRAYSCALE = 0,
                DISPLAY_VGA_1024X1024 = 5,
                DISPLAY_VGA_1024X768 = 4,
                DISPLAY_VGA_800X600 = 3,
                DISPLAY_CCIR = 2,
                DISPLAY_RS170NI = 1,
                DISPLAY_RS170 = 0
            }
        };

        public class DisplayInfo
        {
            private unsafe void* _oVisionEnv;

            public int yDeferred;
            public DisplayMode eDisplayMode;
            public int yInvertDisplay;
            public double dDisplayGain;
            public double dDisplayOffset;
            public int iBitPlane;
            public int iLowThreshold;
            public int iHighThreshold;
            public byte[] ucCustomLUT;

            /// <summary>
            /// Same numbers as the first set of EnvironInfo.DisplayType.
            /// </summary>
            public enum DisplayMode
            {
                DISPLAY_CUSTOM_LUT = 5,
                DISPLAY_ZERO = 4,
                DISPLAY_SATURATED = 3,
                DISPLAY_DYNAMIC_BINARY = 2,
                DISPLAY_BINARY = 1,
                DISPLAY_GRAYSCALE = 0
            }
        }

        /// <summary>
        /// Only the disposing path releases the environment.
        /// </summary>
        protected virtual void Dispose(bool p)
        {
            if (p == true)
            {
                ReleaseEnvironment();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Values 0 to 7 share their names and order with DsPropertyList, but from 8 on they differ
        /// (8 is OFFSET here but BacklightCompensation there), so the indices are not
        /// interchangeable.
        /// </summary>
        public enum UEYE_PROPERTY
        {
            EXPOSURE = 15,
            PIXEL_CLOCK = 14,
            BLUE_GAIN = 13,
            GREEN_GAIN = 12,
            RED_GAIN = 11,
            MASTER_GAIN = 10,
            GAIN_BOOST = 9,
            OFFSET = 8,

            WHITE_BALANCE = 7,
            COLOR_ENABLE = 6,
            GAMMA = 5,
            SHARPNESS = 4,
            SATURATION = 3,
            HUE = 2,
            CONTRAST = 1,
            BRIGHTNESS = 0
        }

    }
}
