using System;
using System.Runtime.InteropServices;
using CALVATRA.Video;
using Xunit;

// Measurements of VideoFrame on frames drawn here with known answers; 0.01 mm pixels, so
// tolerances are a fraction of a pixel or of a percent.
public class VideoFrameTests
{
    const double Px = 0.01;

    // A 16-bit frame whose pixel (x, y mm) holds counts(x, y), as a camera fills it.
    static unsafe SingleVideoFrame Frame(int w, int h, Func<double, double, double> counts)
    {
        var f = new SingleVideoFrame { Width = w, Height = h, PixelWidth = Px, PixelHeight = Px, ShutterTime = 1.0, EnergyDensityMultiplier = 1.0, RawBytesPerRow = 2 * w };
        ushort* raw = (ushort*)Marshal.AllocHGlobal(w * h * 2);
        for (int j = 0; j < h; j++)
            for (int i = 0; i < w; i++)
                raw[j * w + i] = (ushort)(2 * Math.Round(counts((i - (w - 1) / 2.0) * Px, ((h - 1) / 2.0 - j) * Px)));
        f.RawPixel16 = raw;
        return f;
    }

    static void Near(double expected, double actual, double tolerance) => Assert.InRange(actual, expected - tolerance, expected + tolerance);

    static Func<double, double, double> Spot(double cx, double cy, double s1, double s2, double angle, double peak = 30000)
    {
        return (x, y) =>
        {
            double u = (x - cx) * Math.Cos(angle) + (y - cy) * Math.Sin(angle), v = -(x - cx) * Math.Sin(angle) + (y - cy) * Math.Cos(angle);
            return peak * Math.Exp(-u * u / (2 * s1 * s1) - v * v / (2 * s2 * s2));
        };
    }

    // Centroid, 4-sigma, ellipse widths, azimuth and ellipticity.
    [Fact]
    public void MomentsOfARotatedEllipticalSpot()
    {
        double a = Math.PI / 6;
        var f = Frame(160, 120, Spot(0.053, -0.021, 0.12, 0.06, a));
        Near(0.053, f.GetCentroidLocation(Axis.X, 0), 0.1 * Px);
        Near(-0.021, f.GetCentroidLocation(Axis.Y, 0), 0.1 * Px);
        Near(4 * Math.Sqrt(0.0144 * Math.Pow(Math.Cos(a), 2) + 0.0036 * Math.Pow(Math.Sin(a), 2)), f.GetFourSigma(Axis.X, 0), 0.1 * Px);
        Near(0.48, f.GetBeamWidth(Axis.EllipseMajor, 0), 0.1 * Px);
        Near(0.24, f.GetBeamWidth(Axis.EllipseMinor, 0), 0.1 * Px);
        Near(a, f.GetAzimuthAngle(0), 0.002);
        Near(2.0, f.GetEllipticity(AxisAligned.MajorMinor, 0), 0.005);
    }

    // Percent-of-peak and knife-edge widths, peak location and the 1D Gaussian fit.
    [Fact]
    public void WidthsAndGaussianFitOfARoundSpot()
    {
        var f = Frame(128, 96, Spot(0.025, 0.015, 0.08, 0.08, 0));
        Near(0.32, f.GetPercentOfPeak(13.5335, Axis.X), 0.1 * Px);
        Near(0.32, f.GetKnifeEdge(Axis.Y, 0.007), 0.32 * 0.01);
        Near(0.015, f.GetKnifeEdgeCenter(Axis.Y, 0.007, -1, 1, 1, -1), 0.1 * Px);
        Near(0.025, f.GetPeakLocation(Axis.X), 1e-9);
        double x = f.GetCentroidLocation(Axis.X, 0.007), y = f.GetCentroidLocation(Axis.Y, 0.007);
        double[,] profile = f.GetLineProfile(Axis.X, ref x, ref y);
        OneDGaussianResults fit = f.GetOneDGaussian(profile, Axis.X, ProfileType.Line, x, y, ModulationTypeEnum.Worst, 0, false);
        Near(0.16, fit.w, 0.16 * 0.005);
        Near(2.3548 * 0.08, fit.FWHM, 0.19 * 0.005);
        Near(0.025, fit.Centroid, 0.1 * Px);
        Assert.True(fit.Correlation > 0.999);
        Assert.Equal(3, fit.dExpProfile.GetLength(0));
    }

    // The threshold and region of total power, scaled by the power calibration.
    [Fact]
    public void PowerThresholdAndRegion()
    {
        // A 0.67 % plateau in one corner is background: the 0.7 % threshold drops it, no threshold
        // keeps it. A second spot lies outside the region, which reaches beyond the frame.
        var spot = Spot(-0.2, 0.1, 0.05, 0.05, 0);
        var second = Spot(0.35, -0.2, 0.05, 0.05, 0, 20000);
        var f = Frame(128, 96, (x, y) => spot(x, y) + second(x, y) + (x < -0.5 && y > 0.3 ? 200 : 0));
        Near(-0.2, f.GetCentroidLocation(Axis.X, 0.007, -2, 2, 0.1, -2), 0.1 * Px);
        Assert.True(f.GetCentroidLocation(Axis.X, 0.0, -2, 2, 0.1, -2) < -0.2 - 0.2 * Px);
        double power = f.GetTotalPower(0.007, -2, 2, 0.1, -2);
        Assert.InRange(power, 2 * Math.PI * 0.0025 * 30000 * 0.98, 2 * Math.PI * 0.0025 * 30000);
        f.EnergyDensityMultiplier = 3;
        Near(3 * power, f.GetTotalPower(0.007, -2, 2, 0.1, -2), 1e-9 * power);
    }

    // The 2D top hat the results table shows.
    [Fact]
    public void TopHatOfAFlatDisc()
    {
        var f = Frame(100, 80, (x, y) => x * x + y * y <= 0.04 ? 20000 : 0);
        TwoDTopHatResults r = f.GetTwoDTopHat(0.007);
        Near(0.40, r.Width, 1e-9);
        Near(0.40, r.Height, 1e-9);
        Near(20000, r.Mean, 1e-6);
        Near(0, r.StdDev, 1e-6);
        Assert.InRange(r.EffectiveArea, Math.PI * 0.04 * 0.98, Math.PI * 0.04 * 1.02);
    }
}
