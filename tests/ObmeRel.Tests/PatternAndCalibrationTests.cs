using System;
using System.IO;
using ObmeRel;
using Xunit;

// The pattern finder and the calibrations, as the program calls them.
public class PatternAndCalibrationTests : IDisposable
{
    readonly VisionEnviron env = new VisionEnviron(VisionEnviron.AcquireHardware.DO_NOTHING, "");

    public void Dispose()
    {
        env.Dispose();
    }

    CamImage Image(int w, int h, int background)
    {
        var cam = new CamImage(env.oVisionEnv, 0, 0, w, h, CamImage.ImageBufType.CREATE_8);
        cam.Fill(background);
        return cam;
    }

    // An L-shaped mark centred at (cx, cy), turned by angle degrees.
    static void DrawMark(CamImage cam, double cx, double cy, double angle)
    {
        double a = angle * Math.PI / 180, c = Math.Cos(a), s = Math.Sin(a);
        for (int y = 0; y < 240; y++)
            for (int x = 0; x < 320; x++)
            {
                double u = (x - cx) * c + (y - cy) * s, v = -(x - cx) * s + (y - cy) * c;
                if ((u >= -20 && u < 20 && v >= -20 && v < -8) || (u >= -20 && u < -8 && v >= -20 && v < 20)) cam.WritePoint(x, y, 230);
            }
    }

    static vbVsToolRect Rect(double x, double y, double w, double h)
    {
        return new vbVsToolRect { dCenter = new double[] { x, y }, dWidth = w, dHeight = h };
    }

    [Fact]
    public void TrainedTemplateIsFoundShiftedAndTurnedAndNotInABlankImage()
    {
        CamImage cam = Image(320, 240, 40);
        DrawMark(cam, 100, 100, 0);
        var template = new FTemplate(cam.oCamImage, Rect(100, 100, 50, 50), 3, -180, 180, new double[] { 1, 1 }, new double[] { 1, 1 });
        Assert.Equal(FTemplate.ResultFlags.OK, template.iResultFlags);
        string file = Path.GetTempFileName();
        Assert.Equal(0, template.SaveFTemplate(file));
        var loaded = new FTemplate(cam.oCamImage, file);
        File.Delete(file);
        Assert.Equal(FTemplate.ResultFlags.OK, loaded.iResultFlags);
        Assert.Equal(50, loaded.pbMask.GetLength(1));

        CamImage scene = Image(320, 240, 40);
        DrawMark(scene, 210, 150, 35);
        var templates = new[] { loaded };
        var finder = new Finder(scene.oCamImage, Rect(160, 120, 320, 240), 1, ref templates);
        Assert.Equal(0, finder.Find(1, templates));
        Assert.Equal(1, loaded.iNumResultPoints);
        Assert.InRange(loaded.ptFPoint[0].dLoc[0], 209, 211);
        Assert.InRange(loaded.ptFPoint[0].dLoc[1], 149, 151);
        Assert.InRange(loaded.ptFPoint[0].dOrientation, 32, 38);
        Assert.True(loaded.ptFPoint[0].dScore > 0.9);

        CamImage blank = Image(320, 240, 40);
        finder = new Finder(blank.oCamImage, Rect(160, 120, 320, 240), 1, ref templates);
        finder.Find(1, templates);
        Assert.Equal(0, loaded.iNumResultPoints);
        ToolTests.DisposeTwice(finder, template);
    }

    [Fact]
    public void SquareTargetCalibratesAndTheCalibrationSurvivesItsFile()
    {
        CamImage cam = Image(320, 240, 230);
        for (int y = 0; y < 240; y++)
            for (int x = 0; x < 320; x++)
                if (x >= 40 && x < 280 && y >= 40 && y < 200 && (x - 40) % 40 < 20 && (y - 40) % 40 < 20) cam.WritePoint(x, y, 20);
        var target = new TargetCalibrate(cam.oCamImage) { tToolRect = Rect(160, 120, 300, 220), dSquareSpacing = 10 };
        Assert.Equal(0, target.SquaresCalibrate());
        Assert.Equal(24, target.NumCornersUsed);
        double[] mm = new double[2];
        cam.MMPerPixel(new double[] { 1, 1 }, mm);
        Assert.Equal(0.25, mm[0], 6);
        Assert.Equal(0.25, mm[1], 6);

        string file = Path.GetTempFileName();
        Assert.Equal(0, new CalibLoadStore().SaveCalib(cam.oCamImage, file));
        CamImage other = Image(320, 240, 0);
        var store = new CalibLoadStore();
        Assert.Equal(0, store.LoadCalib(other.oCamImage, file));
        other.MMPerPixel(new double[] { 1, 1 }, mm);
        Assert.Equal(0.25, mm[0], 6);
        File.WriteAllText(file, "not a calibration");
        Assert.NotEqual(0, store.LoadCalib(other.oCamImage, file));
        Assert.Equal(CalibLoadStore.CalibLoadStoreResults.LOAD_CALIB_INVALID_FILE_TYPE, store.iResultFlags);
        File.Delete(file);
    }

    [Fact]
    public void RobotTransformFromPointPairsMapsANewPoint()
    {
        CamImage cam = Image(32, 32, 0);
        var calib = new RobotVisionCalib(cam.oCamImage, 4);
        double[,] img = { { 0, 0 }, { 10, 0 }, { 0, 10 }, { 10, 10 } };
        for (int i = 0; i < 4; i++)
        {
            calib.dImagePts[i, 0] = img[i, 0];
            calib.dImagePts[i, 1] = img[i, 1];
            // The robot sees the image turned by 90 degrees and moved by (300, 50).
            calib.dRobotPts[i, 0] = 300 - img[i, 1];
            calib.dRobotPts[i, 1] = 50 + img[i, 0];
            calib.dRobotPts[i, 2] = 12;
        }
        Assert.Equal(0, calib.DoIt());
        double[] xyz = new double[3], theta = new double[3];
        Assert.Equal(0, calib.TransLoc(calib.VisionToRobotTrans, new double[] { 4, 6, 0 }, new double[] { 5, 0, 0 }, xyz, theta));
        Assert.Equal(294, xyz[0], 6);
        Assert.Equal(54, xyz[1], 6);
        Assert.Equal(95, theta[2], 6);
        double[] back = new double[3];
        calib.TransPt(calib.RobotToVisionTrans, xyz, ref back);
        Assert.Equal(4, back[0], 6);
    }
}
