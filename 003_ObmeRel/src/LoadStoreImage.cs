/*
 * Loads and saves images through the native file functions. Set pcFileName (plus eFileType and
 * quality for saving), then call LoadImageData or SaveImageData with an image handle. Each stores
 * the native flags in iResultFlags and returns SUCCESS (0) only when every flag is clear;
 * ErrorString turns the flags into text.
 */
using System;
using System.Runtime.InteropServices;
using static ObmeRel.NativeMethods;

namespace ObmeRel
{
    public class LoadStoreImage
    {
        public string pcFileName;
        public FileType eFileType;
        public int iWidth;
        public int iHeight;
        public SByte cBitsPerPixel;
        public Int32 quality;
        public FileIOResults iResultFlags;

        public enum FileIOResults
        {
            FILE_IO_UNSUPPORTED_PNG_FORMAT = 0x004000,
            FILE_IO_UNSUPPORTED_CCF_FORMAT = 0x002000,
            FILE_IO_BAD_CCF_FORMAT = 0x001000,
            FILE_IO_ALLOC_FAILED = 0x000800,
            FILE_IO_INVALID_ACQUISITION = 0x000400,
            FILE_IO_BAD_TIFF_PIXEL_RES = 0x000100,
            FILE_IO_UNSUPPORTED_BMP_FORMAT = 0x000040,
            FILE_IO_GIF_INFO_INCOMPLETE = 0x000020,
            FILE_IO_RAW_INFO_INCORRECT = 0x000010,
            FILE_IO_TIFF_INFO_INCOMPLETE = 0x000008,
            FILE_IO_INVALID_FILE_TYPE = 0x000004,
            FILE_IO_INVALID_CAM_IMAGE = 0x000002,
            FILE_IO_INVALID_FILENAME = 0x000001,
        }


        public enum FileType
        {
            FFORMAT_JPG = 5,
            FFORMAT_PNG = 4,
            FFORMAT_CCF = 3,
            FFORMAT_BMP = 2,
            FFORMAT_RAW = 1,
            FFORMAT_GIF = 0,
            // Other names the callers use for the values above.
            BMP = FFORMAT_BMP, BITMAP = FFORMAT_BMP, PV_BMP = FFORMAT_BMP, eBMP = FFORMAT_BMP, PNG = FFORMAT_PNG, PV_PNG = FFORMAT_PNG, ePNG = FFORMAT_PNG, JPG = FFORMAT_JPG, Jpeg = FFORMAT_JPG, PV_JPEG = FFORMAT_JPG, eJPEG = FFORMAT_JPG, PV_GIF = FFORMAT_GIF
        }

        public enum RETURNCODES
        {
            SUCCESS = 0,
            FAILED = -1
        }

        /// <summary>Reads the file pcFileName into the image; its size and bits per pixel are kept here.</summary>
        public unsafe int LoadImageData(Int64 oCamImage)
        {
            int iWidth, iHeight, iBits, iType;
            // The size, depth and type come back through out parameters and are copied to the
            // fields only on success, so a failed load leaves the previous values in place.
            iResultFlags = (FileIOResults)Module1.vsLoadImage((void*)oCamImage, pcFileName, out iWidth, out iHeight, out iBits, out iType);
            if (iResultFlags != 0)
            {
                return (int)RETURNCODES.FAILED;
            }
            this.iWidth = iWidth;
            this.iHeight = iHeight;
            // SByte holds at most 127, so the depth is capped there; 8 or 24 bits pass through
            // unchanged.
            cBitsPerPixel = (SByte)Math.Min(iBits, 127);
            // The native type code is cast directly, so it has to follow FileType's numbering (GIF
            // 0 through JPG 5).
            eFileType = (FileType)iType;
            return (int)RETURNCODES.SUCCESS;
        }

        /// <summary>Writes the image to pcFileName in the format eFileType (JPG at the given quality).</summary>
        public unsafe int SaveImageData(Int64 oCamImage)
        {
            // eFileType goes as its number, so aliases such as Jpeg and JPG both send 5.
            iResultFlags = (FileIOResults)Module1.vsSaveImage((void*)oCamImage, pcFileName, (int)eFileType, quality);
            return iResultFlags == 0 ? (int)RETURNCODES.SUCCESS : (int)RETURNCODES.FAILED;
        }

        public unsafe string ErrorString()
        {
            byte* _pcTemp;
            string ErrorString;
            // Uses its own fixed code together with the current flags.
            _pcTemp = vsErrorCString(286540577, (int)iResultFlags);
            ErrorString = Marshal.PtrToStringAnsi((IntPtr)_pcTemp);
            return ErrorString;
        }
    }
}
