using System;

namespace ObmeRel
{
    /// <summary>
    /// How a tool draws on the display: 0 draws nothing, 100 draws the tool, 101 the tool and its
    /// results; TEXT adds the result text.
    /// </summary>
    public enum DisplayMode
    {
        DM_NONE = 0, DISPLAY_MODE_OFF = 0, DISPLAY_NONE = 0, DisplayNone = 0, vsDisplayNone = 0, vsDrawNone = 0,
        vsGraphNone = 0, VS_DISPLAY_NONE = 0, VS_DISPLAY_IMAGE_INFO_NONE = 0, LABEL_OFF = 0, DM_INVISIBLE = 0, INVISIBLE = 0,
        DM_TEXT_ON = 1, DISPLAY_OVERLAY = 1,
        DM_COMPLETE = 100, DISPLAY_MODE_ON = 100, DISPLAY_IMAGE = 100, DM_LINE_DRAW_ON_WHITE = 100, EF_MODE_QUADRANGLE = 100,
        VS_DISPLAY_IMAGE_INFO_DETAILS = 100, LABEL_AUTOMATIC = 100, DISPLAY_TOOL = 100, DISPLAY_PIXEL_SET = 100, NORMAL = 100,
        vsDisplayWithImage = 100, VS_ALL_TOOLS = 100, DM_ALL = 100, Data = 100, Processing = 100,
        DISPLAY_MODE_ON_RESULTS = 101, DM_ONTOP = 101, EF_MODE_VALUES_AND_QUADRANGLE = 101,
        VS_DISPLAY_IMAGE_INFO_FIRST_CAND_DETAILS = 101, LABEL_OPERATION = 101, vsDrawAll = 101, LABEL_OPERATION_RESULT = 101
    }

    public class BasciFilter
    {
        /// <summary>The input or output bit plane of a filter: 7, the gray image's most significant bit.</summary>
        public enum BitPlane
        {
            BIT_PLANE_R_G_B = 7
        }
    }

    public enum SearchSpeed
    {
        VsUseAllCores = 0
    }

    public static class VisionSystem
    {
        public const int PV_VSCALIBLOADSTORE = 286540600;
        public const int PV_VSTARGETCALIBRATE = 286540610;
    }

    /// <summary>One pattern match: location, scale (x, y), orientation in degrees and score.</summary>
    public struct VsFPoint
    {
        public double[] dLoc;
        public double[] dScale;
        public double dOrientation;
        public double dScore;
    }

    public struct VsDSProperties
    {
        public string PropertyName;
        public int ySupported;
        public int lMin;
        public int lMax;
        public int lCurrentValue;
    }

    public struct VsDSResolutions
    {
        public string SubType;
        public int iMaxSizeX;
        public int iMaxSizeY;
        public int iBitCount;
        public int iMaxFrameRate;
    }

    public struct VsDirectShowCameras
    {
        public string DeviceName;
        public int iVirtualCamNum;
        public int iWidth;
        public int iHeight;
        public int iNumResolutions;
        public int iSelectedResolution;
        public int yEnabled;
        public int yStreaming;
        public int yReverseOrder;
        public VsDSProperties[] tProperties;
        public VsDSResolutions[] tResolutions;
    }

    public struct VsUEyeProperties
    {
        public string PropertyName;
        public int ySupported;
        public int lMin;
        public int lMax;
        public int lCurrentValue;
    }

    public struct VsUEyeResolutions
    {
        public int iWidth;
        public int iHeight;
        public int iBinningMode;
        public int iSubsamplingMode;
    }

    public struct VsUEyeCameras
    {
        public string cameraID;
        public int iVirtualCamNum;
        public int iWidth;
        public int iHeight;
        public int iNumResolutions;
        public int iSelectedResolution;
        public int yEnabled;
        public VsUEyeProperties[] tProperties;
        public VsUEyeResolutions[] tResolutions;
    }

    public struct VsUEyeAOI
    {
        public int iX;
        public int iY;
        public int iWidth;
        public int iHeight;
    }

    public struct VsGenieCameras
    {
        public string MACname;
        public int iVirtualCamNum;
        public int iWidth;
        public int iHeight;
        public int yEnabled;
        public int yColorCamera;
    }

    public struct VsIPortDevice
    {
        public string MACname;
        public string IPname;
        public int iIPort2Connected;
        public int iIPort6Connected;
    }
}
