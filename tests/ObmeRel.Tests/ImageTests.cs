using System;
using System.Drawing;
using System.IO;
using ObmeRel;
using Xunit;

// The image core as the main program calls it: environment, camera buffers, files, calibration.
public class ImageTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "obmerel" + Guid.NewGuid().ToString("N"));
    readonly VisionEnviron env;

    public ImageTests()
    {
        Directory.CreateDirectory(Path.Combine(dir, "cam1"));
        for (int n = 0; n < 2; n++)
            using (var b = new Bitmap(64, 48))
            {
                for (int y = 0; y < 48; y++)
                    for (int x = 0; x < 64; x++) b.SetPixel(x, y, Color.FromArgb(x * 3 + n * 50, y * 4, 10));
                b.Save(Path.Combine(dir, "cam1", "f" + n + ".png"));
            }
        Environment.SetEnvironmentVariable("OBMEREL_CAMERA_FOLDER", dir);
        env = new VisionEnviron(VisionEnviron.AcquireHardware.DirectShow, "");
    }

    public void Dispose()
    {
        env.Dispose();
        Environment.SetEnvironmentVariable("OBMEREL_CAMERA_FOLDER", null);
        Directory.Delete(dir, true);
    }

    CamImage Buffer(CamImage.ImageBufType type)
    {
        return new CamImage(env.oVisionEnv, 0, 0, 64, 48, type, CamImage.ImagePixelSize.BYTE_NORMAL, -1);
    }

    static int Gray(Color c)
    {
        return (c.R * 299 + c.G * 587 + c.B * 114) / 1000;
    }

    [Fact]
    public void CameraReportsItsCamerasAndAcquiresTheNextFilesPixels()
    {
        var info = new VisionEnviron.EnvironInfo(env.oVisionEnv);
        Assert.Equal(0, info.Inq());
        Assert.Equal(1, info.iNumDSCamsDetected);
        Assert.Equal(64, info.DirectShowCameras[0].iWidth);

        CamImage cam = Buffer(CamImage.ImageBufType.CREATE_32);
        var camInfo = new CamImage.CamImageInfo(cam.oCamImage);
        camInfo.Inq();
        Assert.Equal(1, camInfo.yColorImage);
        for (int n = 0; n < 3; n++)
        {
            Assert.Equal(0, cam.Acquire(CamImage.Wait.WaitForever));
            using (var b = new Bitmap(Path.Combine(dir, "cam1", "f" + n % 2 + ".png")))
            {
                Assert.Equal(b.GetPixel(20, 10).R, cam.ReadColorPoint(cam.oRedImage, 20, 10));
                Assert.Equal(Gray(b.GetPixel(20, 10)), cam.ReadPoint(20, 10));
            }
        }

        camInfo.sPhysCamNum = 3;
        camInfo.Set();
        Assert.NotEqual(0, cam.Acquire(CamImage.Wait.WaitForever));
        Assert.Equal(CamImage.ResultFlags.ACQUIRE_NO_CAMERA, cam.iResultFlags);
    }

    [Fact]
    public void FileLoadedAndSavedKeepsItsPixelsAndAMissingFileIsFlagged()
    {
        CamImage a = Buffer(CamImage.ImageBufType.CREATE_8), b = Buffer(CamImage.ImageBufType.CREATE_8);
        var io = new LoadStoreImage { pcFileName = Path.Combine(dir, "cam1", "f1.png") };
        Assert.Equal((int)LoadStoreImage.RETURNCODES.SUCCESS, io.LoadImageData(a.oCamImage));
        Assert.Equal(64, io.iWidth);
        a.WritePoint(5, 6, 200);
        Assert.Equal(200, a.ReadPoint(5, 6));
        foreach (var type in new[] { LoadStoreImage.FileType.BMP, LoadStoreImage.FileType.PNG })
        {
            io.pcFileName = Path.Combine(dir, "copy." + type);
            io.eFileType = type;
            Assert.Equal(0, io.SaveImageData(a.oCamImage));
            Assert.Equal(0, io.LoadImageData(b.oCamImage));
            for (int y = 0; y < 48; y += 7)
                for (int x = 0; x < 64; x += 9) Assert.Equal(a.ReadPoint(x, y), b.ReadPoint(x, y));
            Assert.Equal(200, b.ReadPoint(5, 6));
        }
        io.pcFileName = Path.Combine(dir, "none.png");
        Assert.NotEqual(0, io.LoadImageData(b.oCamImage));
        Assert.Equal(LoadStoreImage.FileIOResults.FILE_IO_INVALID_FILENAME, io.iResultFlags);
        Assert.Equal("FILE_IO_INVALID_FILENAME", io.ErrorString());
    }

    [Fact]
    public void CalibrationConvertsPixelsAndMillimetresAndRectsConvertBothWays()
    {
        CamImage cam = Buffer(CamImage.ImageBufType.CREATE_8);
        var cal = new Calibrate(cam.oCamImage, 4);
        double[,] pix = { { 0, 0 }, { 40, 0 }, { 0, 30 }, { 40, 30 } };
        for (int i = 0; i < 4; i++)
        {
            cal.dImagePts[i, 0] = pix[i, 0];
            cal.dImagePts[i, 1] = pix[i, 1];
            cal.dWorldPts[i, 0] = 100 + pix[i, 0] / 2;
            cal.dWorldPts[i, 1] = pix[i, 1] / 2;
        }
        Assert.Equal(0, cal.DoIt());
        double[] p = { 110, 5 };
        cam.MMToPixel(p, p);
        Assert.Equal(20, p[0], 6);
        Assert.Equal(10, p[1], 6);
        double[] mm = new double[2];
        cam.MMPerPixel(new double[] { 1, 1 }, mm);
        Assert.Equal(0.5, mm[0], 6);

        var tool = new vbVsToolRect();
        var im = new vbVsImRect { iX = 10, iY = 4, iWidth = 20, iHeight = 8 };
        cam.ConvertRect(CamImage.ConvType.USER_TO_TOOL, ref tool, ref im);
        Assert.Equal(109.75, tool.dCenter[0], 6);
        Assert.Equal(10, tool.dWidth, 6);
        var back = new vbVsImRect();
        cam.ConvertRect(CamImage.ConvType.TOOL_TO_USER, ref tool, ref back);
        Assert.Equal(im, back);

        Assert.Equal(0, new Calibrate(cam.oCamImage, 0).DoIt());
        cam.MMToPixel(new double[] { 110, 5 }, p);
        Assert.Equal(110, p[0], 6);
    }

    [Fact]
    public void ARectPartlyOrWhollyOutsideTheImageRaisesItsFlag()
    {
        CamImage cam = Buffer(CamImage.ImageBufType.CREATE_8);
        cam.Fill(100);
        var rect = new vbVsToolRect { dCenter = new double[] { 10, 10 }, dWidth = 10, dHeight = 10 };
        var count = new CountPixels(cam.oCamImage, CountPixels.Mode.VsPixGray, 7, rect, 1);
        Assert.Equal(0, count.DoIt());
        Assert.Equal(CountPixels.ResultFlags.OK, count.iResultFlags);
        Assert.Equal(100, count.dMean);
        count.tToolRect.dCenter = new double[] { 0, 0 };
        Assert.Equal(0, count.DoIt());
        Assert.Equal(CountPixels.ResultFlags.PIXCNTR_RECT_CLIPPED, count.iResultFlags);
        count.tToolRect.dCenter = new double[] { 500, 500 };
        Assert.NotEqual(0, count.DoIt());
        Assert.Equal(CountPixels.ResultFlags.PIXCNTR_RECT_OUT_BOUND, count.iResultFlags);
        Assert.Equal("PIXCNTR_RECT_OUT_BOUND", count.ErrorString());
    }
}
