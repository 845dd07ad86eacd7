using System;
using ObmeRel;
using Xunit;

// The measuring tools on a synthetic image the test draws: a bright rectangle and a disc.
public class ToolTests : IDisposable
{
    readonly VisionEnviron env = new VisionEnviron(VisionEnviron.AcquireHardware.DO_NOTHING, "");
    readonly CamImage cam;

    public ToolTests()
    {
        cam = new CamImage(env.oVisionEnv, 0, 0, 200, 150, CamImage.ImageBufType.CREATE_8);
        cam.Fill(30);
        for (int y = 0; y < 150; y++)
            for (int x = 0; x < 200; x++)
            {
                if (x >= 40 && x < 120 && y >= 30 && y < 90) cam.WritePoint(x, y, 220);
                if ((x - 160) * (x - 160) + (y - 110) * (y - 110) <= 400) cam.WritePoint(x, y, 200);
            }
    }

    public void Dispose()
    {
        env.Dispose();
    }

    static vbVsToolRect Rect(double x, double y, double w, double h, double angle = 0)
    {
        return new vbVsToolRect { dCenter = new double[] { x, y }, dWidth = w, dHeight = h, dAngle = angle };
    }

    // A second Dispose, as a using block after an explicit call makes, leaves the freed native block alone.
    internal static void DisposeTwice(params IDisposable[] tools)
    {
        foreach (IDisposable tool in tools)
        {
            tool.Dispose();
            tool.Dispose();
        }
    }

    [Fact]
    public void PixelStatisticsCountTheRectangle()
    {
        var count = new CountPixels(cam.oCamImage, CountPixels.Mode.MODE_BINARY, 7, Rect(80, 60, 100, 80), 1);
        Assert.Equal(0, count.DoIt());
        Assert.Equal(80 * 60, count.iPixelCount);
        Assert.Equal(79.5, count.dCentroid[0], 6);
        Assert.Equal(59.5, count.dCentroid[1], 6);

        var rot = new CountRotPixels(cam.oCamImage) { tToolRect = Rect(80, 60, 40, 40, 30), eMode = CountRotPixels.Mode.GRAY_STATS };
        Assert.Equal(0, rot.DoIt());
        Assert.Equal(220, rot.dMean);
        Assert.Equal(0, rot.dStdDev);

        var hist = new Histogram(cam.oCamImage, 7, Rect(80, 60, 100, 80));
        Assert.Equal(0, hist.DoIt());
        Assert.Equal(80 * 60, hist.plData[220]);
        Assert.Equal(100 * 80 - 80 * 60, hist.plData[30]);

        var proj = new Projection(cam.oCamImage) { tToolRect = Rect(80, 60, 100, 80), yPositiveImage = 1 };
        Assert.Equal(0, proj.DoIt());
        Assert.Equal(100, proj.iNumXData);
        Assert.Equal(60 * 220 + 20 * 30, proj.pwXProjData[50]);
        DisposeTwice(count, rot, hist, proj);
    }

    [Fact]
    public void ImageToolsWriteTheirResult()
    {
        var auto = new CamImage.AutoThreshold { oCamImage = cam.oCamImage, tToolRect = Rect(80, 60, 100, 80) };
        Assert.Equal(0, auto.DoIt());
        Assert.InRange(auto.iThresholds[0], 31, 220);

        var output = new CamImage(env.oVisionEnv, 0, 0, 200, 150, CamImage.ImageBufType.CREATE_8);
        var threshold = new Threshold(cam.oCamImage, 7, auto.iThresholds[0], 255, Rect(100, 75, 200, 150), output.oCamImage, 7, 0);
        Assert.Equal(0, threshold.DoIt());
        Assert.Equal(255, output.ReadPoint(50, 40));
        Assert.Equal(0, output.ReadPoint(10, 10));

        var erode = new BMorph(output.oCamImage, 7, Rect(100, 75, 200, 150), BMorph.Operation.ERODE, output.oCamImage, 7, 0);
        Assert.Equal(0, erode.DoIt());
        Assert.Equal(0, output.ReadPoint(40, 40));
        Assert.Equal(255, output.ReadPoint(41, 40));

        var diff = new Arithmetic(cam.oCamImage, cam.oCamImage, Rect(100, 75, 200, 150), Arithmetic.Operation.OPERATION_ABS_DIFF, output.oCamImage);
        Assert.Equal(0, diff.DoIt());
        Assert.Equal(0, output.ReadPoint(50, 40));

        var edges = new EdgeFilter(cam.oCamImage, 7, Rect(100, 75, 200, 150), EdgeFilter.Method.FILTER_SOBEL, 50, output.oCamImage, 7, 0);
        Assert.Equal(0, edges.DoIt());
        Assert.Equal(255, output.ReadPoint(40, 60));
        Assert.Equal(0, output.ReadPoint(80, 60));

        var copy = new Copy(cam.oCamImage, -1, Rect(80, 60, 20, 20), 0, output.oCamImage) { dOutCenter = new double[] { 20, 20 } };
        Assert.Equal(0, copy.DoIt());
        Assert.Equal(220, output.ReadPoint(20, 20));

        var smooth = new Convolve(cam.oCamImage, 7, Rect(100, 75, 200, 150), output.oCamImage);
        Assert.Equal(0, smooth.DoIt());
        Assert.Equal((220 * 6 + 30 * 3) / 9, output.ReadPoint(40, 60));
        DisposeTwice(threshold, erode, diff, edges, copy, smooth, output);
    }

    [Fact]
    public void EdgeToolsFindTheEdgesLineAndCircle()
    {
        var locator = new EdgeLocator(cam.oCamImage, 2048, 10) { dLength = 150, dAngle = 0, sThresh = 50 };
        locator.dStart[0] = 10;
        locator.dStart[1] = 60;
        Assert.Equal(0, locator.LocateEdges());
        Assert.Equal(2, locator.iNumEdges);
        Assert.Equal(29.5, locator.pfEdgeLocs[0], 1);
        Assert.Equal(109.5, locator.pfEdgeLocs[1], 1);
        Assert.True(locator.psEdgeMags[0] > 0);

        var line = new LineFitter(cam.oCamImage) { tToolRect = Rect(80, 30, 60, 20) };
        Assert.Equal(0, line.FitLine());
        Assert.Equal(0, line.dFoundAngle, 1);
        Assert.Equal(29.5, line.dFoundCenter[1], 1);

        var arc = new ArcFitter(cam.oCamImage) { dNominalRadius = 18, dSearchRadiusRange = 12, yBrightCircle = 1, sMaxEdgePoints = 24 };
        arc.dNominalCenter[0] = 158;
        arc.dNominalCenter[1] = 112;
        Assert.Equal(0, arc.FitArc());
        Assert.Equal(20, arc.dFoundRadius, 0);
        Assert.Equal(160, arc.dFoundCenter[0], 0);

        var missing = new LineFitter(cam.oCamImage) { tToolRect = Rect(160, 20, 30, 20) };
        Assert.NotEqual(0, missing.FitLine());
        Assert.Equal(LineFitter.ResultFlags.FITLINE_TOO_FEW_POINTS_FOR_FIT, missing.iResultFlags & LineFitter.ResultFlags.FITLINE_ERROR_MASK);
        DisposeTwice(locator, line, arc);
    }

    [Fact]
    public void BlobsAreCountedWithTheirFeatures()
    {
        cam.WritePoint(80, 60, 30);
        var blobs = new Connectivity(cam.oCamImage, Rect(100, 75, 200, 150), 1, 100, 1000, 10000) { yThreshold = -1, lBlackToWhite = 128, lWhiteToBlack = 255 };
        Assert.Equal(0, blobs.DoIt());
        Assert.Equal(2, blobs.iNumTopLevelBlobs);
        Assert.Equal((int)Connectivity.ResultFlags.FINISHED, blobs.FindConnectivityBlob(Connectivity.Relation.First));
        Assert.Equal(80 * 60 - 1, blobs.GetConnectivityDoubleFeature(Connectivity.Feature.AREA));
        Assert.Equal(1, blobs.GetConnectivityLongFeature(Connectivity.Feature.CONN_HOLE_COUNT));
        var chain = new Connectivity.ChainDirections[400];
        double[] start = new double[2];
        Assert.Equal(2 * (80 + 60), blobs.GetConnectivityBorderChain(chain, start));
        Assert.Equal(39.5, start[0]);
        Assert.Equal((int)Connectivity.ResultFlags.FINISHED, blobs.FindConnectivityBlob(Connectivity.Relation.NEXT));
        Assert.Equal(160, blobs.GetConnectivityDoubleFeature(Connectivity.Feature.X_CENTROID), 6);
        Assert.NotEqual(0, blobs.FindConnectivityBlob(Connectivity.Relation.NEXT));
        Assert.Equal(0, blobs.FindConnectivityBlobAtLoc(50, 40));
        Assert.Equal(79.5, blobs.GetConnectivityDoubleFeature(Connectivity.Feature.CONN_X_CENTROID), 1);

        var mask = new byte[200 * 150];
        for (int y = 0; y < 10; y++)
            for (int x = 0; x < 10; x++) mask[y * 200 + x] = 255;
        var grip = new ClearGrip(cam.oCamImage, mask, 4.5f, 4.5f) { dCenterX = 80, dCenterY = 60 };
        Assert.Equal(0, grip.DoIt());
        Assert.Equal(100, grip.iArea);
        grip.dCenterX = 40;
        Assert.Equal(0, grip.DoIt());
        Assert.True(grip.iEdgeCount > 0);
        DisposeTwice(blobs, grip);

        var geometry = new Geometry();
        double[] foot = new double[2];
        Assert.Equal(0, geometry.PointLine(new double[] { 5, 5 }, new double[,] { { 0, 0 }, { 10, 0 } }, foot));
        Assert.Equal(new[] { 5.0, 0 }, foot);
        Assert.Equal(0, geometry.LineLineIntersect(new double[,] { { 0, 0 }, { 1, 0 } }, new double[,] { { 0, 1 }, { 1, 1 } }, foot));
    }
}
