/*
 * Wraps the native transform image tool, which maps the pixels of an input rectangle through a 3x3
 * matrix into an output image, clipped to a second rectangle. The constructor allocates the native
 * structure and registers it through vsCreateImageTool as a Transform tool. It starts both rects
 * from the caller's rect and sets the matrix to the identity. DoIt flattens the matrix and copies
 * the rects and options into the native structure, runs vsTransform and reads back the result
 * flags.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
namespace ObmeRel
{
    public class Transform : IDisposable
    {
        /// <summary>
        /// Error bits are not in ascending order of name; TRANSFORM_INVALID_STRUCT is 0x40 while
        /// TRANSFORM_ALLOC_FAILED is 0x02. Warning bits start at 0x00010000.
        /// </summary>
        public enum ResultFlags : int
        {
            OK = 0x0,
            TRANSFORM_INVALID_CAM_IMAGE = 0x00000001, //Invalid camera
            TRANSFORM_INVALID_STRUCT = 0x00000040, //Invalid transform structure
            TRANSFORM_ALLOC_FAILED = 0x00000002, //Allocation failed
            TRANSFORM_INVALID_TRANSFORM = 0x00000004, //Invalid matrix
            TRANSFORM_INVALID_INPUT_RECT = 0x00000008, //Invalid input rectangle
            TRANSFORM_INVALID_CLIPPING_RECT = 0x00000010, //Invalid clipping rectangle
            TRANSFORM_INVALID_ACQUISITION = 0x00000020, //Invalid acquisition
            TRANSFORM_NO_LICENSE = 0x00000080, //No license
            TRANSFORM_INPUT_RECT_CLIPPED = 0x00010000, //Input rectangle has been clipped
            TRANSFORM_CLIPPING_RECT_CLIPPED = 0x00020000, //Clipping rectangle has been clipped
        }

        unsafe private VsStTransform* ptTransform;
        unsafe private void* _oInCamImage;
        unsafe private void* _oOutCamImage;
        public vbVsToolRect tToolRect;
        public vbVsToolRect tOutClipToolRect;
        /// <summary>
        /// Rows and columns of the matrix. The constructor sets the diagonal to 1, so an untouched
        /// matrix maps each point to itself.
        /// </summary>
        public double[,] dTrans = new double[3, 3];
        public int yBilinear;
        public int yWorldSpace;
        public DisplayMode eInDisplayMode;
        public DisplayMode eOutDisplayMode;
        public ResultFlags iResultFlags;
        public unsafe Transform(long oInCamImage, vbVsToolRect vbToolRect, long oOutCamImage)
        {
            ptTransform = (VsStTransform*)Module1.malloc((ulong)sizeof(VsStTransform));
            _oInCamImage = (void*)oInCamImage;
            _oOutCamImage = (void*)oOutCamImage;
            Module1.vsCreateImageTool(&ptTransform->h, VsTools.Transform, _oInCamImage, _oOutCamImage, &ptTransform->a);
            tToolRect = vbToolRect;
            // Both rects are copies of the same struct value, so they start with the same dCenter
            // array until one is given a new one.
            tOutClipToolRect = vbToolRect;
            dTrans[0, 0] = dTrans[1, 1] = dTrans[2, 2] = 1;
        }

        public unsafe int DoIt()
        {
            CopyInputs();
            int iRetVal = Module1.vsTransform(ptTransform);
            // Flags are read after every run, whatever vsTransform returned.
            iResultFlags = (ResultFlags)ptTransform->h.iResultFlags;
            return iRetVal;
        }

        unsafe void CopyInputs()
        {
            ptTransform->a.tToolRect = VsNRect.From(tToolRect);
            // The output position always follows the input rect's center; there is no separate
            // output-center field.
            ptTransform->a.dOutX = tToolRect.dCenter[0];
            ptTransform->a.dOutY = tToolRect.dCenter[1];
            // Input MSB, output MSB and output bit plane are fixed at 7, and protection is off, on
            // every run.
            ptTransform->a.iInMSB = 7;
            ptTransform->a.iOutMSB = 7;
            ptTransform->a.iOutBitPlane = 7;
            ptTransform->a.yProtectBits = 0;
            ptTransform->a.eInDisplayMode = (int)eInDisplayMode;
            ptTransform->a.eOutDisplayMode = (int)eOutDisplayMode;
            ptTransform->tOutClipRect = VsNRect.From(tOutClipToolRect);
            for (int i = 0; i < 9; i++)
            {
                // Flattens the matrix row by row: i / 3 is the row and i % 3 is the column. For
                // example, i = 5 reads dTrans[1, 2].
                ptTransform->dTrans[i] = dTrans[i / 3, i % 3];
            }
            ptTransform->yBilinear = yBilinear;
            ptTransform->yWorldSpace = yWorldSpace;
        }

        public unsafe string ErrorString()
        {
            return Marshal.PtrToStringAnsi((IntPtr)Module1.vsErrorString(ptTransform));
        }
        ~Transform()
        {
            this.Dispose(false);
        }
        private unsafe void DestroyStructure()
        {
            Module1.vsDispose(ptTransform);
            Module1.free(ptTransform);
        }
        private unsafe void FreeStructure()
        {
            Module1.free(ptTransform);
        }
        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (ptTransform == null)
                return;
            if (disposing)
            {
                Module1.vsDispose(ptTransform);
                Module1.free(ptTransform);
                // Clearing the pointer makes a later Dispose return at the null check.
                ptTransform = null;
            }
            else
            {
                // The finalizer path frees the native memory without calling vsDispose.
                this.FreeStructure();
            }
        }
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
