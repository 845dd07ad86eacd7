// Stand-in for the vision library's native core, which can't be had here. It is compiled into the
// ObmeRel assembly (003), whose wrappers call it. This file holds the images: each image lives in
// unmanaged memory and the Int64 handles the wrappers pass around point at its VsImage header.
// An 8-bit gray image holds one byte a pixel. A colour camera image is a 32-bit BGRA buffer with a
// gray (luminance) image and three 8-bit plane views (red, green, blue) into it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace ObmeRel
{
    /// <summary>The calibration and settings of a camera image, as CamImageInfo reads them.</summary>
    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsCamInfo
    {
        public short sPhysCamNum;
        public double dTimeout;
        public int yAsyncTriggered;
        public double dExposureTime, dGain, dOffset, dGainRed, dGainGreen, dGainBlue;
        public int yBinX, yBinY;
        public int yOriginLL;
        public double dXPixelSize, dYPixelSize;
        public fixed double dPixelToMM[9];
        public fixed double dMMToPixel[9];
        public double dRmsInMM, dRmsInPixels, dMaxErrorMM, dMaxErrorPixels, dTargetAngle;
        public double dCoordXformOffsetX, dCoordXformOffsetY, dCoordXformAngle;
        public double dDisplayX, dDisplayY, dDisplayAngle, dDisplayWidth, dDisplayHeight;
        public int yDisplayPixelUnits, yDisplayImageFitsWindow, yEnableCaptureAOI;
        public int lAOIXMin, lAOIYMin, lAOIXMax, lAOIYMax;
        public int iHWTriggerEdgePolarity;
        public int yCalibrated;
    }

    [StructLayout(LayoutKind.Sequential)]
    internal unsafe struct VsImage
    {
        public int iWidth, iHeight;
        public int iStep;           // bytes from one pixel to the next
        public int iSpan;           // bytes from one row to the next
        public int iBytesPerPixel;  // 1 gray or plane, 4 colour
        public byte* pPixels;
        public int yOwnsPixels;
        public VsImage* pColour;    // a gray image's 32-bit colour buffer, or null
        public VsImage* pRed, pGreen, pBlue;
        public IntPtr hEnv;         // the environment (a GCHandle) that made it
        public int iAcquireFlags;
        public int iFramesAcquired;
        public VsCamInfo info;
    }

    internal static unsafe class VsImages
    {
        static readonly HashSet<IntPtr> live = new HashSet<IntPtr>();

        public static void* Alloc(long bytes)
        {
            IntPtr p = Marshal.AllocHGlobal((IntPtr)bytes);
            byte* b = (byte*)p;
            for (long i = 0; i < bytes; i++) b[i] = 0;
            return (void*)p;
        }

        public static bool IsImage(void* p)
        {
            lock (live) return p != null && live.Contains((IntPtr)p);
        }

        static VsImage* NewHeader()
        {
            VsImage* im = (VsImage*)Alloc(sizeof(VsImage));
            lock (live) live.Add((IntPtr)im);
            return im;
        }

        public static void Identity(VsImage* im)
        {
            for (int i = 0; i < 9; i++)
            {
                im->info.dPixelToMM[i] = i % 4 == 0 ? 1 : 0;
                im->info.dMMToPixel[i] = i % 4 == 0 ? 1 : 0;
            }
            im->info.dXPixelSize = im->info.dYPixelSize = 1;
        }

        /// <summary>A gray image, with a colour buffer and its planes when colour is asked for.</summary>
        public static VsImage* Create(IntPtr env, int w, int h, bool colour)
        {
            VsImage* im = Buffer(env, w, h, 1);
            Identity(im);
            im->info.dTimeout = 5;
            im->info.dGain = im->info.dGainRed = im->info.dGainGreen = im->info.dGainBlue = 1;
            if (colour)
            {
                VsImage* c = Buffer(env, w, h, 4);
                im->pColour = c;
                im->pBlue = Plane(c, 0);
                im->pGreen = Plane(c, 1);
                im->pRed = Plane(c, 2);
            }
            return im;
        }

        static VsImage* Buffer(IntPtr env, int w, int h, int bpp)
        {
            VsImage* im = NewHeader();
            im->iWidth = Math.Max(w, 1);
            im->iHeight = Math.Max(h, 1);
            im->iBytesPerPixel = im->iStep = bpp;
            im->iSpan = im->iWidth * bpp;
            im->pPixels = (byte*)Alloc((long)im->iSpan * im->iHeight);
            im->yOwnsPixels = 1;
            im->hEnv = env;
            return im;
        }

        static VsImage* Plane(VsImage* c, int offset)
        {
            VsImage* p = NewHeader();
            *p = *c;
            p->iBytesPerPixel = 1;
            p->pPixels = c->pPixels + offset;
            p->yOwnsPixels = 0;
            return p;
        }

        public static void Free(VsImage* im)
        {
            if (!IsImage(im)) return;
            if (im->pColour != null)
            {
                Free(im->pRed); Free(im->pGreen); Free(im->pBlue); Free(im->pColour);
            }
            lock (live) live.Remove((IntPtr)im);
            if (im->yOwnsPixels != 0) Marshal.FreeHGlobal((IntPtr)im->pPixels);
            Marshal.FreeHGlobal((IntPtr)im);
        }

        /// <summary>The pixel a coordinate falls in: pixel n covers n - 0.5 up to n + 0.5.</summary>
        public static int Px(double d)
        {
            return (int)Math.Floor(d + 0.5);
        }

        public static bool Inside(VsImage* im, int x, int y)
        {
            return x >= 0 && y >= 0 && x < im->iWidth && y < im->iHeight;
        }

        /// <summary>The gray value of a pixel; a 32-bit image gives its luminance.</summary>
        public static int Gray(VsImage* im, int x, int y)
        {
            byte* p = im->pPixels + (long)y * im->iSpan + (long)x * im->iStep;
            if (im->iBytesPerPixel == 4) return (p[2] * 299 + p[1] * 587 + p[0] * 114) / 1000;
            return p[0];
        }

        /// <summary>A gray image's value, or a 32-bit image's packed 0xRRGGBB.</summary>
        public static int Read(VsImage* im, int x, int y)
        {
            byte* p = im->pPixels + (long)y * im->iSpan + (long)x * im->iStep;
            if (im->iBytesPerPixel == 4) return p[0] | p[1] << 8 | p[2] << 16;
            return p[0];
        }

        public static void Write(VsImage* im, int x, int y, int v)
        {
            byte* p = im->pPixels + (long)y * im->iSpan + (long)x * im->iStep;
            if (im->iBytesPerPixel == 4)
            {
                p[0] = (byte)v; p[1] = (byte)(v >> 8); p[2] = (byte)(v >> 16); p[3] = 255;
            }
            else p[0] = (byte)Math.Max(0, Math.Min(255, v));
        }

        /// <summary>The pixel at a sub-pixel location, bilinear; 0 outside the image.</summary>
        public static double Sample(VsImage* im, double x, double y)
        {
            int x0 = (int)Math.Floor(x), y0 = (int)Math.Floor(y);
            double fx = x - x0, fy = y - y0, v = 0;
            for (int j = 0; j < 2; j++)
                for (int i = 0; i < 2; i++)
                {
                    int xi = Math.Max(0, Math.Min(im->iWidth - 1, x0 + i)), yi = Math.Max(0, Math.Min(im->iHeight - 1, y0 + j));
                    v += Gray(im, xi, yi) * (i == 1 ? fx : 1 - fx) * (j == 1 ? fy : 1 - fy);
                }
            return v;
        }

        /// <summary>Keeps a gray image's luminance in step after its colour buffer changed.</summary>
        public static void UpdateGray(VsImage* im)
        {
            if (im->pColour == null) return;
            for (int y = 0; y < im->iHeight; y++)
                for (int x = 0; x < im->iWidth; x++)
                    Write(im, x, y, Inside(im->pColour, x, y) ? Gray(im->pColour, x, y) : 0);
        }

        public static Bitmap ToBitmap(VsImage* im)
        {
            VsImage* src = im->pColour != null ? im->pColour : im;
            var bmp = new Bitmap(im->iWidth, im->iHeight, PixelFormat.Format32bppArgb);
            BitmapData d = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb);
            for (int y = 0; y < im->iHeight; y++)
            {
                uint* row = (uint*)((byte*)d.Scan0 + (long)y * d.Stride);
                for (int x = 0; x < im->iWidth; x++)
                {
                    int v = Read(src, x, y);
                    row[x] = src->iBytesPerPixel == 4 ? 0xFF000000u | (uint)v : 0xFF000000u | (uint)(v << 16 | v << 8 | v);
                }
            }
            bmp.UnlockBits(d);
            return bmp;
        }

        /// <summary>Copies a picture into the image, clipped to both; a colour image gets the colour too.</summary>
        public static void FromBitmap(VsImage* im, Bitmap picture)
        {
            using (var bmp = new Bitmap(picture.Width, picture.Height, PixelFormat.Format32bppArgb))
            {
                using (Graphics g = Graphics.FromImage(bmp)) g.DrawImage(picture, 0, 0, picture.Width, picture.Height);
                BitmapData d = bmp.LockBits(new Rectangle(0, 0, bmp.Width, bmp.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                int w = Math.Min(im->iWidth, bmp.Width), h = Math.Min(im->iHeight, bmp.Height);
                VsImage* target = im->pColour != null ? im->pColour : im;
                for (int y = 0; y < h; y++)
                {
                    uint* row = (uint*)((byte*)d.Scan0 + (long)y * d.Stride);
                    for (int x = 0; x < w; x++)
                    {
                        int rgb = (int)(row[x] & 0xFFFFFF);
                        if (target->iBytesPerPixel == 4) Write(target, x, y, rgb);
                        else Write(target, x, y, ((rgb >> 16 & 255) * 299 + (rgb >> 8 & 255) * 587 + (rgb & 255) * 114) / 1000);
                    }
                }
                bmp.UnlockBits(d);
            }
            UpdateGray(im);
        }
    }
}
