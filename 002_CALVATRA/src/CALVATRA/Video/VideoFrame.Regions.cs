/*
 * The rest of VideoFrame: the region forms of the measurements that the full-frame wrappers in
 * VideoFrame.cs hand on to, and that the program's measurement regions call directly. A region is
 * (leftX, topY, rightX, bottomY) in mm, top being the larger Y; XtoCol and YtoRow turn it into a
 * pixel box, which is clipped to the frame. A pixel's signal is its value above ZeroLevel. Where a
 * thresholdFraction is given, pixels whose signal is below that fraction of the region's peak
 * signal (or not above zero) are ignored. Power densities are signal times EnergyDensityMultiplier
 * / ShutterTime / gain, in W/mm^2, and powers are those densities times the pixel area, in W;
 * profiles carry 100 times the density (W/cm^2), the scale of Get3DSurface. The second moments of
 * a region are kept in the age-checked cache of Get3DSurface and GetPeakLocation.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace CALVATRA.Video {
    public partial class VideoFrame {
        /// <summary>
        /// Colour table of the false-colour bitmaps; built on first use.
        /// </summary>
        private static ColorTable.ColorTable mBitmapColorTable;

        /// <summary>
        /// Power density in W/mm^2 of one count of signal: the energy-density multiplier divided
        /// by the shutter time and by the linear gain, 10^(dB/20), as in Get3DSurface.
        /// </summary>
        private double PowerScale {
            get { return mEnergyDensityMultiplier / ShutterTime / Math.Pow(10.0, Gain_dB * 0.05); }
        }

        /// <summary>
        /// Calculate the Two-dimensional "Tophat" power of the laser beam inside a region. The
        /// plateau is the set of pixels at or above half the peak: Width and Height are its
        /// half-peak chords through its centroid (mm), Mean, StdDev, Min and Max its power
        /// densities (W/mm^2), TopHatFactor is Mean / Max, and EffectiveArea is the total power
        /// over the peak power density (mm^2).
        /// </summary>
        public TwoDTopHatResults GetTwoDTopHat(double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double peak = PeakSignal(iMin, jMin, iMax, jMax);
            double level = Level(thresholdFraction, peak);
            double half = peak * 0.5;
            double total = 0.0, sum = 0.0, sumSquares = 0.0, sumX = 0.0, sumY = 0.0;
            double min = double.MaxValue, max = double.MinValue;
            int count = 0;
            for (int j = jMin; j <= jMax; j++) {
                for (int i = iMin; i <= iMax; i++) {
                    double v = pixels[j, i] - zero;
                    if (v >= level) total += v;
                    if (v >= half) {
                        count++;
                        sum += v;
                        sumSquares += v * v;
                        sumX += ColtoX(i);
                        sumY += RowtoY(j);
                        if (v < min) min = v;
                        if (v > max) max = v;
                    }
                }
            }
            TwoDTopHatResults results = new TwoDTopHatResults();
            double scale = PowerScale;
            if (count == 0) {
                results.Width = results.Height = results.Mean = results.StdDev = double.NaN;
                results.Min = results.Max = results.TopHatFactor = results.EffectiveArea = double.NaN;
                return results;
            }
            double mean = sum / count;
            results.Mean = mean * scale;
            results.StdDev = Math.Sqrt(Math.Max(sumSquares / count - mean * mean, 0.0)) * scale;
            results.Min = min * scale;
            results.Max = max * scale;
            results.TopHatFactor = mean / max;
            results.EffectiveArea = total * mPixelWidth * mPixelHeight / peak;
            // The chords run along the row and the column through the plateau's centroid.
            int col = Clip(XtoCol(sumX / count), iMin, iMax);
            int row = Clip(YtoRow(sumY / count), jMin, jMax);
            double lo, hi;
            double[,] line = PixelLine(Axis.X, col, row, iMin, jMin, iMax, jMax);
            CrossingEdges(line, col - iMin, half, out lo, out hi);
            results.Width = Math.Abs(hi - lo);
            line = PixelLine(Axis.Y, col, row, iMin, jMin, iMax, jMax);
            CrossingEdges(line, row - jMin, half, out lo, out hi);
            results.Height = Math.Abs(hi - lo);
            return results;
        }

        /// <summary>
        /// Calculate the Two-dimensional "Gaussian" fit of the laser beam inside a region. The
        /// summed profiles along two perpendicular directions (X and Y, or the ellipse axes for
        /// EllipseMajor, EllipseMinor and BothMajorMinor) are each fitted with the Hermite-Gaussian
        /// iteration of GetOneDGaussian. Width and Height are twice the fitted sigmas, PeakHeight
        /// is the fitted peak in W/cm^2, Correlation compares the fitted surface with the pixels
        /// inside its 1/e^2 ellipse and WorstModulation is the largest modulation, in percent,
        /// inside its half-maximum ellipse.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public TwoDGaussianResults GetTwoDGaussian(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double peak = PeakSignal(iMin, jMin, iMax, jMax);
            double level = Level(thresholdFraction, peak);
            bool ellipse = (axis == Axis.EllipseMajor) || (axis == Axis.EllipseMinor) || (axis == Axis.BothMajorMinor);
            double angle = 0.0;
            if (ellipse) {
                angle = AzimuthOf(Moments(thresholdFraction, iMin, jMin, iMax, jMax));
                if (double.IsNaN(angle)) angle = 0.0;
            }
            double[] centre = new double[2];
            double[] sigma = new double[2];
            double total = 0.0;
            for (int k = 0; k < 2; k++) {
                // The second direction of X/Y is Y, sampled at the pixel height; the ellipse axes
                // are both sampled at the pixel width.
                bool alongY = !ellipse && (k == 1);
                double step = alongY ? mPixelHeight : mPixelWidth;
                double sStart;
                double[] sums = ProjectedSums(angle + k * Math.PI * 0.5, step, level, iMin, jMin, iMax, jMax, out sStart);
                mdExpandedProfile = new double[3, sums.Length];
                total = 0.0;
                for (int n = 0; n < sums.Length; n++) {
                    mdExpandedProfile[0, n] = sStart + n * step;
                    mdExpandedProfile[1, n] = sums[n];
                    total += sums[n];
                }
                double amplitude, fitSigma;
                FitHermiteGaussian(alongY ? Axis.Y : Axis.X, out centre[k], out fitSigma, out amplitude);
                // The fit's Sigma is the 1/e half width, sqrt(2) times the Gaussian sigma.
                sigma[k] = fitSigma / Math.Sqrt(2.0);
            }
            TwoDGaussianResults results = new TwoDGaussianResults();
            double cos = Math.Cos(angle), sin = Math.Sin(angle);
            results.CenterX = centre[0] * cos - centre[1] * sin;
            results.CenterY = centre[0] * sin + centre[1] * cos;
            results.Width = 2.0 * sigma[0];
            results.Height = 2.0 * sigma[1];
            // The fitted surface holds the thresholded signal: its peak is the total over 2 pi
            // sigma1 sigma2.
            double height = total * mPixelWidth * mPixelHeight / (2.0 * Math.PI * sigma[0] * sigma[1]);
            results.PeakHeight = height * PowerScale * 100.0;
            results.PeakToAverage = Get2DPeakToAverage(leftX, topY, rightX, bottomY);
            double n0 = 0.0, sd = 0.0, sf = 0.0, sdd = 0.0, sff = 0.0, sdf = 0.0, worst = 0.0;
            for (int j = jMin; j <= jMax; j++) {
                for (int i = iMin; i <= iMax; i++) {
                    double dx = ColtoX(i) - results.CenterX;
                    double dy = RowtoY(j) - results.CenterY;
                    double u = (dx * cos + dy * sin) / sigma[0];
                    double w = (-dx * sin + dy * cos) / sigma[1];
                    double e = Math.Exp(-0.5 * (u * u + w * w));
                    if (e < 0.135335) continue;
                    double fit = height * e;
                    double v = pixels[j, i] - zero;
                    n0++;
                    sd += v; sf += fit; sdd += v * v; sff += fit * fit; sdf += v * fit;
                    if (e >= 0.5) {
                        double modulation = (fit - v) * 100.0 / fit;
                        if (Math.Abs(modulation) > Math.Abs(worst)) worst = modulation;
                    }
                }
            }
            results.Correlation = (n0 * sdf - sd * sf) / Math.Sqrt((n0 * sdd - sd * sd) * (n0 * sff - sf * sf));
            results.WorstModulation = worst;
            return results;
        }

        /// <summary>
        /// Perform a gaussian fit of a profile (row 0 positions, row 1 values). The Gaussian
        /// exp(-((x - Centroid)/Sigma)^2) is found by the Hermite-Gaussian iteration: the profile's
        /// projections on the first three Hermite terms give the shift of the centre and the
        /// ratio of the widths exactly for a Gaussian profile. w is 2 sigma, w2 is 2 w, FWHM is
        /// 2.3548 sigma. dExpProfile holds the positions, the profile (less its baseline when
        /// bSubstractBaseline is set and the wings beyond 2 w from the centre give one) and the
        /// fitted curve, which is the reference for modulation: manual at dCursorPosition, or the
        /// best or worst one within the FWHM, whose position is returned as CursorPos.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public unsafe OneDGaussianResults GetOneDGaussian(double[,] dProfile, Axis axis, ProfileType profile, double offx, double offy, ModulationTypeEnum modulation_type, double dCursorPosition, [MarshalAs(UnmanagedType.U1)] bool bSubstractBaseline, double leftX, double topY, double rightX, double bottomY) {
            int n = dProfile.GetLength(1);
            mdExpandedProfile = new double[3, n];
            for (int k = 0; k < n; k++) {
                mdExpandedProfile[0, k] = dProfile[0, k];
                mdExpandedProfile[1, k] = dProfile[1, k];
            }
            double centroid, sigma, amplitude;
            FitHermiteGaussian(axis, out centroid, out sigma, out amplitude);
            OneDGaussianResults results = new OneDGaussianResults();
            if (bSubstractBaseline) {
                // The wings beyond 2 w (4 sigma) from the centre carry no beam; their mean is the
                // baseline.
                double limit = 2.0 * Math.Sqrt(2.0) * sigma;
                double sum = 0.0;
                int count = 0;
                for (int k = 0; k < n; k++) {
                    if (Math.Abs(mdExpandedProfile[0, k] - centroid) > limit) {
                        sum += mdExpandedProfile[1, k];
                        count++;
                    }
                }
                if (count >= 3) {
                    for (int k = 0; k < n; k++) {
                        mdExpandedProfile[1, k] -= sum / count;
                    }
                    results.bBaseLineFound = true;
                    FitHermiteGaussian(axis, out centroid, out sigma, out amplitude);
                }
            }
            double sd = 0.0, sf = 0.0, sdd = 0.0, sff = 0.0, sdf = 0.0;
            for (int k = 0; k < n; k++) {
                double x = (mdExpandedProfile[0, k] - centroid) / sigma;
                double fit = amplitude * Math.Exp(-x * x);
                double v = mdExpandedProfile[1, k];
                mdExpandedProfile[2, k] = fit;
                sd += v; sf += fit; sdd += v * v; sff += fit * fit; sdf += v * fit;
            }
            results.Correlation = (n * sdf - sd * sf) / Math.Sqrt((n * sdd - sd * sd) * (n * sff - sf * sf));
            results.w = Math.Sqrt(2.0) * sigma;
            results.w2 = 2.0 * results.w;
            results.FWHM = 2.0 * Math.Sqrt(Math.Log(2.0)) * sigma;
            results.Centroid = centroid;
            results.PeakHeight = amplitude;
            results.PeakToAverage = GetPeakToAverage();
            double position = dCursorPosition;
            if (modulation_type == ModulationTypeEnum.Best) {
                results.Modulation = GetBestModulation(axis, centroid, results.FWHM, &position);
            } else if (modulation_type == ModulationTypeEnum.Worst) {
                results.Modulation = GetWorstModulation(axis, centroid, results.FWHM, &position);
            } else {
                results.Modulation = GetModulationAtCursor(axis, dCursorPosition);
            }
            results.CursorPos = position;
            results.dExpProfile = mdExpandedProfile;
            return results;
        }

        /// <summary>
        /// Line profile of the region through the anchor: along the row at offsetY for X, along
        /// the column at offsetX for Y (the anchor moves onto that pixel line), or along the
        /// ellipse axis through the anchor for EllipseMajor and EllipseMinor (the anchor moves
        /// inside the region; positions are distances from it). Row 0 is the position in mm, row
        /// 1 the power density in W/cm^2.
        /// </summary>
        public double[,] GetLineProfile(Axis axis, ref double offsetX, ref double offsetY, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            double[,] line;
            if ((axis == Axis.EllipseMajor) || (axis == Axis.EllipseMinor)) {
                double angle = AxisAngle(axis, 0.007, iMin, jMin, iMax, jMax);
                int anchorIndex;
                line = SampleLine(angle, ref offsetX, ref offsetY, iMin, jMin, iMax, jMax, out anchorIndex);
            } else {
                int col = Clip(XtoCol(offsetX), iMin, iMax);
                int row = Clip(YtoRow(offsetY), jMin, jMax);
                if (axis == Axis.Y) {
                    offsetX = ColtoX(col);
                } else {
                    offsetY = RowtoY(row);
                }
                line = PixelLine(axis == Axis.Y ? Axis.Y : Axis.X, col, row, iMin, jMin, iMax, jMax);
            }
            ScaleRows(line, PowerScale * 100.0);
            return line;
        }

        /// <summary>
        /// Line profiles along the major (row 1) and minor (row 2) ellipse axes through the
        /// region's centroid; row 0 is the distance from the centroid in mm, and a row is 0 where
        /// its line has left the region.
        /// </summary>
        public double[,] GetMajorMinorLineProfile(double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            double[] m = Moments(0.007, iMin, jMin, iMax, jMax);
            double angle = AzimuthOf(m);
            if (double.IsNaN(angle)) angle = 0.0;
            double x = double.IsNaN(m[1]) ? (leftX + rightX) * 0.5 : m[1];
            double y = double.IsNaN(m[2]) ? (topY + bottomY) * 0.5 : m[2];
            double x2 = x, y2 = y;
            int anchorMajor, anchorMinor;
            double[,] major = SampleLine(angle, ref x, ref y, iMin, jMin, iMax, jMax, out anchorMajor);
            double[,] minor = SampleLine(angle + Math.PI * 0.5, ref x2, ref y2, iMin, jMin, iMax, jMax, out anchorMinor);
            // Both lines are sampled at whole steps from the centroid, so they share one grid.
            int before = Math.Max(anchorMajor, anchorMinor);
            int after = Math.Max(major.GetLength(1) - anchorMajor, minor.GetLength(1) - anchorMinor);
            double[,] result = new double[3, before + after];
            double scale = PowerScale * 100.0;
            for (int k = 0; k < before + after; k++) {
                result[0, k] = (k - before) * mPixelWidth;
                int a = k - before + anchorMajor;
                int b = k - before + anchorMinor;
                if ((a >= 0) && (a < major.GetLength(1))) result[1, k] = major[1, a] * scale;
                if ((b >= 0) && (b < minor.GetLength(1))) result[2, k] = minor[1, b] * scale;
            }
            return result;
        }

        /// <summary>
        /// The horizontal (row 1) and vertical (row 2) line profiles through the anchor on one
        /// position axis (row 0, mm): row 1 is the density at X = position on the anchor's row,
        /// row 2 the density at Y = position on the anchor's column, and 0 outside the region.
        /// The anchor moves onto the centre of its pixel.
        /// </summary>
        public double[,] GetXYLineProfile(ref double offsetX, ref double offsetY, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            offsetX = ColtoX(Clip(XtoCol(offsetX), iMin, iMax));
            offsetY = RowtoY(Clip(YtoRow(offsetY), jMin, jMax));
            double xLow = ColtoX(iMin), xHigh = ColtoX(iMax), yLow = RowtoY(jMax), yHigh = RowtoY(jMin);
            double start = Math.Min(xLow, yLow);
            int n = (int)Math.Round((Math.Max(xHigh, yHigh) - start) / mPixelWidth) + 1;
            double[,] result = new double[3, n];
            double scale = PowerScale * 100.0;
            for (int k = 0; k < n; k++) {
                double p = start + k * mPixelWidth;
                result[0, k] = p;
                if ((p >= xLow - 1e-9) && (p <= xHigh + 1e-9)) result[1, k] = Bilinear(p, offsetY) * scale;
                if ((p >= yLow - 1e-9) && (p <= yHigh + 1e-9)) result[2, k] = Bilinear(offsetX, p) * scale;
            }
            return result;
        }

        /// <summary>
        /// Summed profile of the region along the axis: every pixel's density times its area,
        /// gathered into steps of one pixel along X, Y or an ellipse axis, divided by the step.
        /// Row 0 is the position (mm, along the axis), row 1 the line density in W/cm.
        /// </summary>
        public double[,] GetSumProfile(Axis axis, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            double step = (axis == Axis.Y) ? mPixelHeight : mPixelWidth;
            double angle = AxisAngle(axis, 0.007, iMin, jMin, iMax, jMax);
            double sStart;
            double[] sums = ProjectedSums(angle, step, double.NegativeInfinity, iMin, jMin, iMax, jMax, out sStart);
            double[,] result = new double[2, sums.Length];
            // W/mm^2 times mm^2 over mm is W/mm; times 10 gives W/cm.
            double scale = PowerScale * mPixelWidth * mPixelHeight / step * 10.0;
            for (int k = 0; k < sums.Length; k++) {
                result[0, k] = sStart + k * step;
                result[1, k] = sums[k] * scale;
            }
            return result;
        }

        /// <summary>
        /// Centroid (first moment) of the thresholded signal in a pixel box, in mm: its Y for
        /// Axis.Y, its X otherwise. The box is ordered and clipped to the frame.
        /// </summary>
        protected double AxisCentroidPosition(Axis axis, double thresholdFraction, ref int iMin, ref int jMin, ref int iMax, ref int jMax) {
            ClipBox(ref iMin, ref jMin, ref iMax, ref jMax);
            double[] m = Moments(thresholdFraction, iMin, jMin, iMax, jMax);
            return (axis == Axis.Y) ? m[2] : m[1];
        }

        /// <summary>
        /// Ellipticity from the second moments: the larger over the smaller of the X and Y sigmas
        /// (DefaultXY) or of the major and minor sigmas (MajorMinor).
        /// </summary>
        public double GetEllipticity(AxisAligned aligned, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            double[] m = RegionMoments(thresholdFraction, leftX, topY, rightX, bottomY);
            double a, b;
            if (aligned == AxisAligned.MajorMinor) {
                a = SigmaSquareOf(m, Axis.EllipseMajor);
                b = SigmaSquareOf(m, Axis.EllipseMinor);
            } else {
                a = Math.Max(m[3], m[4]);
                b = Math.Min(m[3], m[4]);
            }
            return Math.Sqrt(a / b);
        }

        /// <summary>
        /// Second-moment beam width along X, Y or an ellipse axis: 2 w with w = 2 sigma, the same
        /// scale as GetFourSigma.
        /// </summary>
        public double GetBeamWidth(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            return 4.0 * Math.Sqrt(SigmaSquareOf(RegionMoments(thresholdFraction, leftX, topY, rightX, bottomY), axis));
        }

        /// <summary>
        /// Angle of the major axis from the camera's X axis, counter-clockwise, in radians
        /// (-pi/2 to pi/2): half the angle whose tangent is 2 sigma_xy / (sigma_x^2 - sigma_y^2).
        /// NaN when no pixel passes the threshold.
        /// </summary>
        public double GetAzimuthAngle(double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            return AzimuthOf(RegionMoments(thresholdFraction, leftX, topY, rightX, bottomY));
        }

        /// <summary>
        /// Mixed second moment sigma_xy of the thresholded signal, in mm^2.
        /// </summary>
        public double GetMixedMoment(double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            return RegionMoments(thresholdFraction, leftX, topY, rightX, bottomY)[5];
        }

        /// <summary>
        /// Variance (second central moment) of the thresholded signal along X, Y or an ellipse
        /// axis, in mm^2.
        /// </summary>
        public double GetSigmaSquare(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            return SigmaSquareOf(RegionMoments(thresholdFraction, leftX, topY, rightX, bottomY), axis);
        }

        /// <summary>
        /// 90/10 knife edge: the power passed by a knife edge moving along the axis reaches 10 %
        /// and 90 % of the total at two positions. The centre is their mean; the width is their
        /// distance times 1.561, which turns the 10-90 distance of a Gaussian (2.563 sigma) into
        /// its 4 sigma diameter.
        /// </summary>
        protected double KnifeEdgeWidthCenter([MarshalAs(UnmanagedType.U1)] bool center, Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            double level = Level(thresholdFraction, PeakSignal(iMin, jMin, iMax, jMax));
            double step = (axis == Axis.Y) ? mPixelHeight : mPixelWidth;
            double sStart;
            double[] sums = ProjectedSums(AxisAngle(axis, thresholdFraction, iMin, jMin, iMax, jMax), step, level, iMin, jMin, iMax, jMax, out sStart);
            double total = 0.0;
            foreach (double s in sums) total += s;
            if (!(total > 0.0)) return double.NaN;
            double p10 = CumulativePosition(sums, sStart, step, 0.1 * total);
            double p90 = CumulativePosition(sums, sStart, step, 0.9 * total);
            if (center) return (p10 + p90) * 0.5;
            return (p90 - p10) * 1.561;
        }

        /// <summary>
        /// Width in mm between the points where the line profile through the region's peak, along
        /// the axis, falls below the given percent of the peak (13.5335 gives the 1/e^2 width).
        /// </summary>
        public double GetPercentOfPeak(double percent, Axis axis, double leftX, double topY, double rightX, double bottomY) {
            double lo, hi;
            PercentOfPeakEdges(percent, axis, leftX, topY, rightX, bottomY, out lo, out hi);
            return Math.Abs(hi - lo);
        }

        /// <summary>
        /// Centre, in mm, of the percent-of-peak width of GetPercentOfPeak. Along an ellipse axis
        /// it is the distance from the peak along that axis.
        /// </summary>
        public double GetPercentOfPeakCenter(double percent, Axis axis, double leftX, double topY, double rightX, double bottomY) {
            double lo, hi;
            PercentOfPeakEdges(percent, axis, leftX, topY, rightX, bottomY, out lo, out hi);
            return (lo + hi) * 0.5;
        }

        /// <summary>
        /// Peak signal over the mean signal of the pixels at or above 13.5335 % of the peak (the
        /// 1/e^2 area), the two-dimensional form of GetPeakToAverage.
        /// </summary>
        public double Get2DPeakToAverage(double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double peak = PeakSignal(iMin, jMin, iMax, jMax);
            double level = Level(0.135335, peak);
            double sum = 0.0;
            int count = 0;
            for (int j = jMin; j <= jMax; j++) {
                for (int i = iMin; i <= iMax; i++) {
                    double v = pixels[j, i] - zero;
                    if (v >= level) {
                        sum += v;
                        count++;
                    }
                }
            }
            return peak / (sum / count);
        }

        /// <summary>
        /// Peak pixel (I = column, J = row) inside a box of pixel indices, which is ordered and
        /// clipped to the frame; the first of equal maxima in row order wins.
        /// </summary>
        protected IPoint PointPeakPosition(ref int x1, ref int y1, ref int x2, ref int y2) {
            ClipBox(ref x1, ref y1, ref x2, ref y2);
            short[,] pixels = Pixel;
            IPoint peak = new IPoint();
            peak.I = x1;
            peak.J = y1;
            int max = pixels[y1, x1];
            for (int j = y1; j <= y2; j++) {
                for (int i = x1; i <= x2; i++) {
                    if (pixels[j, i] > max) {
                        max = pixels[j, i];
                        peak.I = i;
                        peak.J = j;
                    }
                }
            }
            return peak;
        }

        /// <summary>
        /// Integer sums of the thresholded signal of a pixel box: per column for X, per row for Y.
        /// Row 0 holds the column or row index, row 1 the sum.
        /// </summary>
        protected int[,] GetSum(Axis axis, double thresholdFraction, ref int iMin, ref int jMin, ref int iMax, ref int jMax) {
            ClipBox(ref iMin, ref jMin, ref iMax, ref jMax);
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double level = Level(thresholdFraction, PeakSignal(iMin, jMin, iMax, jMax));
            bool alongY = (axis == Axis.Y);
            int first = alongY ? jMin : iMin;
            int[,] result = new int[2, (alongY ? jMax - jMin : iMax - iMin) + 1];
            for (int k = 0; k < result.GetLength(1); k++) {
                double sum = 0.0;
                for (int m = (alongY ? iMin : jMin); m <= (alongY ? iMax : jMax); m++) {
                    double v = alongY ? pixels[first + k, m] - zero : pixels[m, first + k] - zero;
                    if (v >= level) sum += v;
                }
                result[0, k] = first + k;
                result[1, k] = (int)Math.Round(sum);
            }
            return result;
        }

        /// <summary>
        /// Location in mm of the peak pixel inside the region, along X or Y.
        /// </summary>
        public double GetPeakLocation(Axis axis, double leftX, double topY, double rightX, double bottomY) {
            IPoint peak = PointPeakPosition(leftX, topY, rightX, bottomY);
            if (axis == Axis.X) {
                return ColtoX(peak.I);
            }
            return RowtoY(peak.J);
        }

        /// <summary>
        /// Total power in W of the thresholded signal inside the region: the sum of the pixel
        /// power densities times the pixel area, so it scales with EnergyDensityMultiplier.
        /// </summary>
        public double GetTotalPower(double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            return PowerAbove(Level(thresholdFraction, PeakSignal(iMin, jMin, iMax, jMax)), iMin, jMin, iMax, jMax);
        }

        /// <summary>
        /// Power in W of the box's pixels whose signal is at or above level.
        /// </summary>
        private double PowerAbove(double level, int iMin, int jMin, int iMax, int jMax) {
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double sum = 0.0;
            for (int j = jMin; j <= jMax; j++) {
                for (int i = iMin; i <= iMax; i++) {
                    double v = pixels[j, i] - zero;
                    if (v >= level) sum += v;
                }
            }
            return sum * PowerScale * mPixelWidth * mPixelHeight;
        }

        /// <summary>
        /// Total power in W of the whole frame's thresholded signal.
        /// </summary>
        public double GetTotalPower(double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetTotalPower(thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Total power in W of every pixel of the frame, nothing left out.
        /// </summary>
        public double GetTotalPower() {
            return (PowerAbove(double.NegativeInfinity, 0, 0, Pixel.GetLength(1) - 1, Pixel.GetLength(0) - 1));
        }

        /// <summary>
        /// Power density in W/mm^2 at the frame's peak pixel.
        /// </summary>
        public double GetPeakPowerDensity() {
            IPoint peak = PeakPosition;
            return (Pixel[peak.J, peak.I] - ZeroLevel) * PowerScale;
        }

        /// <summary>
        /// Power density in W/mm^2 at the region's peak pixel.
        /// </summary>
        public double GetPeakPowerDensity(double leftX, double topY, double rightX, double bottomY) {
            IPoint peak = PointPeakPosition(leftX, topY, rightX, bottomY);
            return (Pixel[peak.J, peak.I] - ZeroLevel) * PowerScale;
        }

        /// <summary>
        /// The frame rendered at the box size centred on the frame, as GetBitmap with the
        /// averaging method and the normal colour table.
        /// </summary>
        public Bitmap GetBitmap(int width, int height, double scaleWidth, double scaleHeight) {
            return GetBitmap(width, height, scaleWidth, scaleHeight, mXOffCenter, mYOffCenter, ScalingMethod.Averaging, ColorTableStyle.Normal);
        }

        /// <summary>
        /// False-colour picture of the frame: width by height pixels showing the window centred
        /// on (xOffCenter, yOffCenter) mm, scaleWidth and scaleHeight picture pixels to a frame
        /// pixel. Averaging takes the mean of the frame pixels under a picture pixel, the other
        /// method the nearest one. The signal is spread over the colour table from zero to full
        /// scale (32768 counts). Outside the frame the picture is black.
        /// </summary>
        public Bitmap GetBitmap(int width, int height, double scaleWidth, double scaleHeight, double xOffCenter, double yOffCenter, ScalingMethod method, ColorTableStyle style) {
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            int rows = pixels.GetLength(0), cols = pixels.GetLength(1);
            if (mBitmapColorTable == null) mBitmapColorTable = new ColorTable.ColorTable();
            uint[] table = mBitmapColorTable.Table;
            double countsPerEntry = (32768.0 - zero) / table.Length;
            double col0 = (cols - 1) * 0.5 + (xOffCenter - mXOffCenter) / mPixelWidth;
            double row0 = (rows - 1) * 0.5 - (yOffCenter - mYOffCenter) / mPixelHeight;
            int binWidth = 1, binHeight = 1;
            if (method == ScalingMethod.Averaging) {
                binWidth = Math.Max(1, (int)(1.0 / scaleWidth));
                binHeight = Math.Max(1, (int)(1.0 / scaleHeight));
            }
            int[] argb = new int[width * height];
            for (int row = 0; row < height; row++) {
                int r0 = (int)Math.Round(row0 + (row - (height - 1) * 0.5) / scaleHeight - (binHeight - 1) * 0.5);
                for (int col = 0; col < width; col++) {
                    int c0 = (int)Math.Round(col0 + (col - (width - 1) * 0.5) / scaleWidth - (binWidth - 1) * 0.5);
                    double sum = 0.0;
                    int count = 0;
                    for (int r = Math.Max(r0, 0); r < Math.Min(r0 + binHeight, rows); r++) {
                        for (int c = Math.Max(c0, 0); c < Math.Min(c0 + binWidth, cols); c++) {
                            sum += pixels[r, c];
                            count++;
                        }
                    }
                    uint color = 0xFF000000u;
                    if (count > 0) {
                        color = table[Clip((int)((sum / count - zero) / countsPerEntry), 0, table.Length - 1)];
                    }
                    argb[row * width + col] = unchecked((int)color);
                }
            }
            Bitmap bitmap = new Bitmap(width, height, PixelFormat.Format32bppRgb);
            BitmapData data = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, PixelFormat.Format32bppRgb);
            try {
                for (int row = 0; row < height; row++) {
                    Marshal.Copy(argb, row * width, new IntPtr(data.Scan0.ToInt64() + (long)row * data.Stride), width);
                }
            } finally {
                bitmap.UnlockBits(data);
            }
            // The resolution carries the size of a picture pixel (25.4 mm an inch), which the
            // picture box reads back to turn its pixels into millimetres.
            bitmap.SetResolution((float)(25.4 * scaleWidth / mPixelWidth), (float)(25.4 * scaleHeight / mPixelHeight));
            return bitmap;
        }

        /// <summary>
        /// Second moments of the thresholded signal of a pixel box: { total signal, centroid X,
        /// centroid Y (mm), sigma_x^2, sigma_y^2, sigma_xy (mm^2) }, NaN when no pixel passes.
        /// Cached per threshold and box like Get3DSurface.
        /// </summary>
        private double[] Moments(double thresholdFraction, int iMin, int jMin, int iMax, int jMax) {
            string key = string.Concat("Moments, ", thresholdFraction.ToString("R"), ", ", iMin.ToString(), ", ", jMin.ToString(), ", ", iMax.ToString(), ", ", jMax.ToString());
            return (double[])GetCachedData(key, delegate {
                short[,] pixels = Pixel;
                double zero = ZeroLevel;
                double level = Level(thresholdFraction, PeakSignal(iMin, jMin, iMax, jMax));
                // Sums are taken about the box centre to keep the differences small.
                double x0 = ColtoX((iMin + iMax) / 2), y0 = RowtoY((jMin + jMax) / 2);
                double s = 0.0, sx = 0.0, sy = 0.0, sxx = 0.0, syy = 0.0, sxy = 0.0;
                for (int j = jMin; j <= jMax; j++) {
                    double dy = RowtoY(j) - y0;
                    for (int i = iMin; i <= iMax; i++) {
                        double v = pixels[j, i] - zero;
                        if (v < level) continue;
                        double dx = ColtoX(i) - x0;
                        s += v;
                        sx += v * dx;
                        sy += v * dy;
                        sxx += v * dx * dx;
                        syy += v * dy * dy;
                        sxy += v * dx * dy;
                    }
                }
                double mx = sx / s, my = sy / s;
                return new double[] { s, x0 + mx, y0 + my, sxx / s - mx * mx, syy / s - my * my, sxy / s - mx * my };
            });
        }

        private double[] RegionMoments(double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            return Moments(thresholdFraction, iMin, jMin, iMax, jMax);
        }

        /// <summary>
        /// Variance along X or Y, or the larger (EllipseMajor) or smaller (EllipseMinor)
        /// eigenvalue of the second-moment matrix.
        /// </summary>
        private static double SigmaSquareOf(double[] m, Axis axis) {
            double mean = (m[3] + m[4]) * 0.5;
            double root = Math.Sqrt((m[3] - m[4]) * (m[3] - m[4]) * 0.25 + m[5] * m[5]);
            if (axis == Axis.Y) return m[4];
            if (axis == Axis.EllipseMajor) return mean + root;
            if (axis == Axis.EllipseMinor) return mean - root;
            return m[3];
        }

        private static double AzimuthOf(double[] m) {
            return 0.5 * Math.Atan2(2.0 * m[5], m[3] - m[4]);
        }

        /// <summary>
        /// Direction of an axis in radians from X: 0 for X, pi/2 for Y, the azimuth of the
        /// region's moments for EllipseMajor and that plus pi/2 for EllipseMinor.
        /// </summary>
        private double AxisAngle(Axis axis, double thresholdFraction, int iMin, int jMin, int iMax, int jMax) {
            if (axis == Axis.Y) return Math.PI * 0.5;
            if ((axis != Axis.EllipseMajor) && (axis != Axis.EllipseMinor)) return 0.0;
            double angle = AzimuthOf(Moments(thresholdFraction, iMin, jMin, iMax, jMax));
            if (double.IsNaN(angle)) angle = 0.0;
            return (axis == Axis.EllipseMinor) ? angle + Math.PI * 0.5 : angle;
        }

        /// <summary>
        /// Signal of the box's pixels at or above level gathered by their position along the
        /// direction angle (x cos + y sin), in bins of step starting at sStart.
        /// </summary>
        private double[] ProjectedSums(double angle, double step, double level, int iMin, int jMin, int iMax, int jMax, out double sStart) {
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double cos = Math.Cos(angle), sin = Math.Sin(angle);
            double sMin = double.MaxValue, sMax = double.MinValue;
            foreach (int i in new int[] { iMin, iMax }) {
                foreach (int j in new int[] { jMin, jMax }) {
                    double s = ColtoX(i) * cos + RowtoY(j) * sin;
                    sMin = Math.Min(sMin, s);
                    sMax = Math.Max(sMax, s);
                }
            }
            double[] sums = new double[(int)Math.Round((sMax - sMin) / step) + 1];
            for (int j = jMin; j <= jMax; j++) {
                double ys = RowtoY(j) * sin;
                for (int i = iMin; i <= iMax; i++) {
                    double v = pixels[j, i] - zero;
                    if (v < level) continue;
                    int k = Clip((int)Math.Round((ColtoX(i) * cos + ys - sMin) / step), 0, sums.Length - 1);
                    sums[k] += v;
                }
            }
            sStart = sMin;
            return sums;
        }

        /// <summary>
        /// Position where the running sum of the bins reaches target, interpolated inside the bin
        /// (bin k spans sStart + (k -/+ 0.5) step).
        /// </summary>
        private static double CumulativePosition(double[] sums, double sStart, double step, double target) {
            double cumulative = 0.0;
            for (int k = 0; k < sums.Length; k++) {
                double previous = cumulative;
                cumulative += sums[k];
                if ((cumulative >= target) && (sums[k] > 0.0)) {
                    return sStart + (k - 0.5 + (target - previous) / sums[k]) * step;
                }
            }
            return sStart + (sums.Length - 0.5) * step;
        }

        private void PercentOfPeakEdges(double percent, Axis axis, double leftX, double topY, double rightX, double bottomY, out double lo, out double hi) {
            int iMin, jMin, iMax, jMax;
            RegionBox(leftX, topY, rightX, bottomY, out iMin, out jMin, out iMax, out jMax);
            int x1 = iMin, y1 = jMin, x2 = iMax, y2 = jMax;
            IPoint peak = PointPeakPosition(ref x1, ref y1, ref x2, ref y2);
            double[,] line;
            int peakIndex;
            if ((axis == Axis.EllipseMajor) || (axis == Axis.EllipseMinor)) {
                double x = ColtoX(peak.I), y = RowtoY(peak.J);
                line = SampleLine(AxisAngle(axis, 0.007, iMin, jMin, iMax, jMax), ref x, ref y, iMin, jMin, iMax, jMax, out peakIndex);
            } else {
                line = PixelLine(axis == Axis.Y ? Axis.Y : Axis.X, peak.I, peak.J, iMin, jMin, iMax, jMax);
                peakIndex = (axis == Axis.Y) ? peak.J - jMin : peak.I - iMin;
            }
            CrossingEdges(line, peakIndex, line[1, peakIndex] * percent / 100.0, out lo, out hi);
        }

        /// <summary>
        /// Walks out from index start while the values (row 1) stay at or above level, and gives
        /// the positions (row 0) where they cross it, interpolated; an end of the line counts as a
        /// crossing.
        /// </summary>
        private static void CrossingEdges(double[,] line, int start, double level, out double lo, out double hi) {
            int last = line.GetLength(1) - 1;
            int k = start;
            while ((k > 0) && (line[1, k - 1] >= level)) k--;
            lo = (k > 0) ? Crossing(line, k - 1, k, level) : line[0, 0];
            k = start;
            while ((k < last) && (line[1, k + 1] >= level)) k++;
            hi = (k < last) ? Crossing(line, k, k + 1, level) : line[0, last];
        }

        private static double Crossing(double[,] line, int a, int b, double level) {
            double dv = line[1, b] - line[1, a];
            if (dv == 0.0) return (line[0, a] + line[0, b]) * 0.5;
            return line[0, a] + (level - line[1, a]) / dv * (line[0, b] - line[0, a]);
        }

        /// <summary>
        /// Signal along the box's row (X) or column (Y) through pixel (col, row): row 0 the X or Y
        /// position of each pixel in mm, row 1 its signal.
        /// </summary>
        private double[,] PixelLine(Axis axis, int col, int row, int iMin, int jMin, int iMax, int jMax) {
            short[,] pixels = Pixel;
            double zero = ZeroLevel;
            double[,] line;
            if (axis == Axis.Y) {
                line = new double[2, jMax - jMin + 1];
                for (int j = jMin; j <= jMax; j++) {
                    line[0, j - jMin] = RowtoY(j);
                    line[1, j - jMin] = pixels[j, col] - zero;
                }
            } else {
                line = new double[2, iMax - iMin + 1];
                for (int i = iMin; i <= iMax; i++) {
                    line[0, i - iMin] = ColtoX(i);
                    line[1, i - iMin] = pixels[row, i] - zero;
                }
            }
            return line;
        }

        /// <summary>
        /// Signal along the straight line at angle through the anchor, which is first moved inside
        /// the box, sampled every pixel width between the line's ends on the box (EndPointsOnLine).
        /// Row 0 is the signed distance from the anchor, row 1 the interpolated signal;
        /// anchorIndex is the anchor's sample.
        /// </summary>
        private double[,] SampleLine(double angle, ref double anchorX, ref double anchorY, int iMin, int jMin, int iMax, int jMax, out int anchorIndex) {
            double left = ColtoX(iMin), top = RowtoY(jMin), right = ColtoX(iMax), bottom = RowtoY(jMax);
            anchorX = Math.Min(Math.Max(anchorX, left), right);
            anchorY = Math.Min(Math.Max(anchorY, bottom), top);
            DPoint lower = new DPoint(), upper = new DPoint(), anchor = new DPoint();
            anchor.X = anchorX;
            anchor.Y = anchorY;
            EndPointsOnLine(angle, anchorX, anchorY, lower, upper, left, top, right, bottom);
            double back = Distance(lower, anchor), ahead = Distance(anchor, upper);
            double ux = Math.Cos(angle), uy = Math.Sin(angle);
            if (double.IsNaN(back) || double.IsNaN(ahead)) {
                back = 0.0;
                ahead = 0.0;
            } else if (back + ahead > 0.0) {
                ux = (upper.X - lower.X) / (back + ahead);
                uy = (upper.Y - lower.Y) / (back + ahead);
            }
            int before = (int)Math.Floor(back / mPixelWidth + 1e-9);
            int after = (int)Math.Floor(ahead / mPixelWidth + 1e-9);
            double[,] line = new double[2, before + after + 1];
            for (int k = 0; k <= before + after; k++) {
                double t = (k - before) * mPixelWidth;
                line[0, k] = t;
                line[1, k] = Bilinear(anchorX + t * ux, anchorY + t * uy);
            }
            anchorIndex = before;
            return line;
        }

        /// <summary>
        /// Signal at (x, y) mm, interpolated between the four nearest pixel centres.
        /// </summary>
        private double Bilinear(double x, double y) {
            short[,] pixels = Pixel;
            int rows = pixels.GetLength(0), cols = pixels.GetLength(1);
            double fc = (x - mXOffCenter) / mPixelWidth + (mWidth - 1) * 0.5;
            double fr = (mYOffCenter - y) / mPixelHeight + (mHeight - 1) * 0.5;
            int c = Clip((int)Math.Floor(fc), 0, Math.Max(cols - 2, 0));
            int r = Clip((int)Math.Floor(fr), 0, Math.Max(rows - 2, 0));
            int c1 = Math.Min(c + 1, cols - 1), r1 = Math.Min(r + 1, rows - 1);
            double ax = Math.Min(Math.Max(fc - c, 0.0), 1.0), ay = Math.Min(Math.Max(fr - r, 0.0), 1.0);
            double top = pixels[r, c] + (pixels[r, c1] - pixels[r, c]) * ax;
            double bottom = pixels[r1, c] + (pixels[r1, c1] - pixels[r1, c]) * ax;
            return top + (bottom - top) * ay - ZeroLevel;
        }

        /// <summary>
        /// Fits exp(-((x - centroid)/sigma)^2) times amplitude to mdExpandedProfile (row 0
        /// positions, row 1 values). The start is the highest point and the half-maximum width;
        /// each round projects the profile, within 3 sigma of the centre (AdjustCompSpace), on the
        /// Hermite-Gaussian terms (GetHermiteGaussianTerms). For a Gaussian profile their ratios
        /// mu = HG1 / (2 HG0) and v = (HG2 + 2 HG0) / (4 HG0) - mu^2 give its width ratio
        /// s^2 = 2v / (1 - 2v) and centre shift mu (1 + s^2) exactly, in units of sigma.
        /// </summary>
        private unsafe void FitHermiteGaussian(Axis axis, out double centroid, out double sigma, out double amplitude) {
            int n = mdExpandedProfile.GetLength(1);
            int peakIndex = 0;
            double max = double.MinValue, min = double.MaxValue;
            for (int k = 0; k < n; k++) {
                if (mdExpandedProfile[1, k] > max) {
                    max = mdExpandedProfile[1, k];
                    peakIndex = k;
                }
                if (mdExpandedProfile[1, k] < min) min = mdExpandedProfile[1, k];
            }
            double half = (max + min) * 0.5;
            int lo = peakIndex, hi = peakIndex;
            while ((lo > 0) && (mdExpandedProfile[1, lo - 1] >= half)) lo--;
            while ((hi < n - 1) && (mdExpandedProfile[1, hi + 1] >= half)) hi++;
            double step = (axis == Axis.Y) ? mPixelHeight : mPixelWidth;
            centroid = mdExpandedProfile[0, peakIndex];
            sigma = (Math.Abs(mdExpandedProfile[0, hi] - mdExpandedProfile[0, lo]) + step) / (2.0 * Math.Sqrt(Math.Log(2.0)));
            amplitude = max;
            bool reverse = mdExpandedProfile[0, 0] > mdExpandedProfile[0, n - 1];
            double hg0, hg1, hg2, fit1, fit2;
            for (int round = 0; round < 50; round++) {
                int iMin, iMax;
                FitSpan(axis, reverse, centroid, sigma, out iMin, out iMax);
                double a = amplitude;
                GetHermiteGaussianTerms(axis, &a, centroid, sigma, iMin, iMax, &hg0, &hg1, &hg2, &fit1, &fit2);
                double mu = hg1 / (2.0 * hg0);
                double v = (hg2 + 2.0 * hg0) / (4.0 * hg0) - mu * mu;
                if (!((v > 0.0) && (v < 0.5))) break;
                amplitude = a;
                double s2 = 2.0 * v / (1.0 - 2.0 * v);
                double shift = mu * (1.0 + s2);
                centroid += shift * sigma;
                sigma *= Math.Sqrt(s2);
                if ((Math.Abs(shift) < 1e-9) && (Math.Abs(s2 - 1.0) < 1e-9)) break;
            }
            // The amplitude of the last round belongs to the previous centre and width; one more
            // projection gives the one of the final fit.
            int jMin, jMax;
            FitSpan(axis, reverse, centroid, sigma, out jMin, out jMax);
            double final = amplitude;
            GetHermiteGaussianTerms(axis, &final, centroid, sigma, jMin, jMax, &hg0, &hg1, &hg2, &fit1, &fit2);
            if (!double.IsNaN(final) && !double.IsInfinity(final)) amplitude = final;
        }

        /// <summary>
        /// Profile indices, in order, within three sigma of the centroid, over which a fit round
        /// projects.
        /// </summary>
        private unsafe void FitSpan(Axis axis, bool reverse, double centroid, double sigma, out int iMin, out int iMax) {
            int lo = GetIndexOfValue(axis, centroid);
            int hi = lo;
            AdjustCompSpace(mdExpandedProfile, reverse, &lo, &hi, centroid, 3.0 * sigma);
            iMin = Math.Min(lo, hi);
            iMax = Math.Max(lo, hi);
        }

        /// <summary>
        /// Reads the cached data under key, or computes, stores and returns it, with the
        /// age-checked locking of Get3DSurface and GetPeakLocation.
        /// </summary>
        private object GetCachedData(string key, Func<object> compute) {
            DataStruct entry;
            CheckBackgroundSubtractionValid();
            while (true) {
                if (mSDataCache.ContainsKey(key)) {
                    entry = (DataStruct)mSDataCache[key];
                    entry.Lock.AcquireReaderLock(1000);
                    object data = entry.Data;
                    if (entry.Age == 0) {
                        entry.Lock.ReleaseReaderLock();
                        return data;
                    }
                    entry.Lock.ReleaseReaderLock();
                    entry.Lock.AcquireWriterLock(1000);
                    if (entry.Age != 0) break;
                    data = entry.Data;
                    entry.Lock.ReleaseWriterLock();
                    return data;
                } else {
                    entry = new DataStruct();
                    entry.Lock.AcquireWriterLock(1000);
                    try {
                        mSDataCache.Add(key, entry);
                        break;
                    } catch (ArgumentException exc1) {
                        if (Globals.LogErrors && Globals.LogExceptions) {
                            Globals.LogExceptionToErrorLog(exc1, this, "CACHING_SECTION__2");
                        }
                    }
                }
            }
            try {
                entry.Data = compute();
                entry.Age = 0;
                return entry.Data;
            } finally {
                entry.Lock.ReleaseWriterLock();
            }
        }

        private void RegionBox(double leftX, double topY, double rightX, double bottomY, out int iMin, out int jMin, out int iMax, out int jMax) {
            iMin = XtoCol(leftX);
            jMin = YtoRow(topY);
            iMax = XtoCol(rightX);
            jMax = YtoRow(bottomY);
            ClipBox(ref iMin, ref jMin, ref iMax, ref jMax);
        }

        /// <summary>
        /// Orders a box of pixel indices and clips it to the frame.
        /// </summary>
        private void ClipBox(ref int iMin, ref int jMin, ref int iMax, ref int jMax) {
            short[,] pixels = Pixel;
            int swap;
            if (iMax < iMin) {
                swap = iMin;
                iMin = iMax;
                iMax = swap;
            }
            if (jMax < jMin) {
                swap = jMin;
                jMin = jMax;
                jMax = swap;
            }
            iMin = Clip(iMin, 0, pixels.GetLength(1) - 1);
            iMax = Clip(iMax, 0, pixels.GetLength(1) - 1);
            jMin = Clip(jMin, 0, pixels.GetLength(0) - 1);
            jMax = Clip(jMax, 0, pixels.GetLength(0) - 1);
        }

        private static int Clip(int value, int min, int max) {
            return (value < min) ? min : ((value > max) ? max : value);
        }

        private double PeakSignal(int iMin, int jMin, int iMax, int jMax) {
            int x1 = iMin, y1 = jMin, x2 = iMax, y2 = jMax;
            IPoint peak = PointPeakPosition(ref x1, ref y1, ref x2, ref y2);
            return Pixel[peak.J, peak.I] - ZeroLevel;
        }

        /// <summary>
        /// Lowest signal a thresholded measurement keeps: the fraction of the peak, and above zero.
        /// </summary>
        private static double Level(double thresholdFraction, double peak) {
            return Math.Max(thresholdFraction * peak, double.Epsilon);
        }

        private static void ScaleRows(double[,] line, double scale) {
            for (int k = 0; k < line.GetLength(1); k++) {
                line[1, k] *= scale;
            }
        }
    }
}
