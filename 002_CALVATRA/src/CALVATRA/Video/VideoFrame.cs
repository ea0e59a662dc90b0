/*
 * Holds one camera frame of signed 16-bit pixels and turns it into beam measurements in
 * millimetres: a resampled 3D intensity surface, peak and centroid positions, and widths,
 * profiles, moments and fits. Most public measurements take the full frame, convert it to a
 * millimetre rectangle with ColtoX and RowtoY, and pass it to overloads that take a region. XtoCol
 * and YtoRow convert back to pixel indices. The surface and the peak location are kept in a
 * synchronized SortedList whose entries carry a lock and an Age. Age 0 means fresh.
 * CheckBackgroundSubtractionValid must run before any lookup, because it ages every entry when the
 * background-subtraction setting no longer matches the pixel state. The peak and centroid pixel
 * positions are kept in their own fields, guarded by validity flags that FinishWrite clears.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Runtime.Serialization;

namespace CALVATRA.Video {
    /// <summary>
    /// A single camera frame with cached beam measurements.
    /// </summary>
    [Serializable()]
    public partial class VideoFrame : Frame {
        /// <summary>
        /// The camera pixel array.
        /// </summary>
        public short[,] mPixel;

        /// <summary>
        /// Backing delegate for the SubtractBackgroundError event. It is combined and removed under
        /// the instance lock, and it is never serialized (the serialization constructor resets it
        /// to null).
        /// </summary>
        private System.EventHandler mSubtractBackgroundError;
        /// <summary>
        /// A cache of commonly obtained data to avoid recalculation.
        /// </summary>
        protected System.Collections.SortedList mDataCache;
        /// <summary>
        /// Synchronized cache of commonly obtained data to avoid recalculation.
        /// </summary>
        protected System.Collections.SortedList mSDataCache;
        /// <summary>
        /// Stored copy of the peak position.
        /// </summary>
        protected IPoint mPeakPosition;
        /// <summary>
        /// Stored copy of the centroid position.
        /// </summary>
        protected IPoint mCentroidPosition;
        /// <summary>
        /// We maintain a boolean value for each pixel.  This is currently unused.
        /// </summary>
        protected bool[,] mMask;
        /// <summary>
        /// Zero level that ZeroLevel reports while mPixelValid is true. When the pixels are
        /// invalid, ZeroLevel reports mRawZeroLevel instead.
        /// </summary>
        protected double mZeroLevel;
        /// <summary>
        /// Zero level reported whenever mPixelValid is false. It is one of the values written by
        /// GetObjectData and read back by the serialization constructor.
        /// </summary>
        protected double mRawZeroLevel;
        /// <summary>
        /// Stored and serialized as it stands; nothing in this class reads it for calculation.
        /// </summary>
        protected int mRawBytesPerRow;
        /// <summary>
        /// Related to date and time.
        /// </summary>
        protected int mTicks;
        /// <summary>
        /// True if the pixel data is valid.
        /// </summary>
        protected bool mPixelValid;
        /// <summary>
        /// True if the peak position data is valid.
        /// </summary>
        protected bool mPeakPositionValid;
        /// <summary>
        /// True if the centroid position data is valid.
        /// </summary>
        protected bool mCentroidPositionValid;
        /// <summary>
        /// True if the background has been subtracted.
        /// </summary>
        protected bool mBackgroundSubtracted;
        /// <summary>
        /// True if we should subtract the background.
        /// </summary>
        protected bool mSubtractBackground;
        /// <summary>
        /// The background frame to be subtracted if background subtraction is enabled.
        /// </summary>
        protected BackgroundFrame mBackgroundFrame;
        /// <summary>
        /// Profile table used by the private modulation, peak-to-average and Hermite-Gaussian
        /// helpers. Row 0 holds positions in mm, row 1 holds intensities, and the last row of the
        /// first dimension is the reference that modulation is measured against. The second
        /// dimension runs along the profile.
        /// </summary>
        private double[,] mdExpandedProfile;

        /// <summary>
        /// True if the background has been subtracted already.
        /// </summary>
        public bool BackgroundSubtracted { [return: MarshalAs(UnmanagedType.U1)] get { return (mBackgroundSubtracted); } [param: MarshalAs(UnmanagedType.U1)] set { mBackgroundSubtracted = value; } }

        /// <summary>
        /// Create a three-dimensional representation of the pixel data.
        /// </summary>
        /// <param name="width">The width of the resulting bitmap in pixel columns.</param>
        /// <param name="height">The height of the resulting bitmap in pixel rows.</param>
        /// <param name="scaleWidth">The width of the capture window that the bitmap should represent.</param>
        /// <param name="scaleHeight">The height of the capture window that the bitmap should represent.</param>
        /// <param name="xOffCenter">The x location of the capture window center.</param>
        /// <param name="yOffCenter">The y location of the capture window center.</param>
        /// <param name="method">The method used to scale the original pixel array.  Currently Sampling and Averaging are implemented.</param>
        /// <returns>The bitmap, cached if already completed and still valid.</returns>
        public Surface3D Get3DSurface(int width, int height, double scaleWidth, double scaleHeight, double xOffCenter, double yOffCenter, ScalingMethod method) {
            // Builds a cache key from every argument, so each distinct size, scale, offset and
            // method gets its own cached surface. The doubles are formatted with ToString under
            // the current culture.
            Surface3D surface;
            string[] Items = new string[14];
            Items[0] = "Bitmap, ";
            Items[1] = width.ToString();
            Items[2] = ", ";
            Items[3] = height.ToString();
            Items[4] = ", ";
            Items[5] = scaleWidth.ToString();
            Items[6] = ", ";
            Items[7] = scaleHeight.ToString();
            Items[8] = ", ";
            Items[9] = xOffCenter.ToString();
            Items[10] = ", ";
            Items[11] = yOffCenter.ToString();
            Items[12] = ", ";
            Items[13] = method.ToString();
            // Must run before the lookup. If the background-subtraction setting changed, every
            // cached entry has its Age raised, and this call then recomputes instead of returning
            // an outdated surface.
            CheckBackgroundSubtractionValid();
            DataStruct entry;
            string key = string.Concat(Items);
            // The loop ends in one of two ways: returning a fresh surface, or breaking out while
            // holding the entry's writer lock with surface and entry set for recomputation.
            while (true) {
                if (mSDataCache.ContainsKey(key)) {
                    entry = (DataStruct)mSDataCache[key];
                    entry.Lock.AcquireReaderLock(1000);
                    surface = (Surface3D)entry.Data;
                    // Age 0 means no background-subtraction change has happened since the entry
                    // was filled, so the stored surface can be returned under the reader lock.
                    if (entry.Age == 0) {
                        entry.Lock.ReleaseReaderLock();
                        return surface;
                    }
                    entry.Lock.ReleaseReaderLock();
                    // The reader lock is released before the writer lock is requested. Another
                    // thread may refresh the entry in that gap, so Age is checked again. If it is
                    // still stale, the writer lock stays held and the loop breaks to recompute;
                    // otherwise the refreshed surface is returned.
                    entry.Lock.AcquireWriterLock(1000);
                    if (entry.Age != 0) break;
                    entry.Lock.ReleaseWriterLock();
                    return surface;
                } else {
                    surface = new Surface3D();
                    entry = new DataStruct();
                    // The writer lock is taken before the entry is published in the cache. Any
                    // other thread that finds the key then blocks on its reader lock until this
                    // call has filled the surface and set Age to 0.
                    entry.Lock.AcquireWriterLock(1000);
                    entry.Data = surface;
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
            // A stale entry keeps its Surface3D. Existing X, Y and Z arrays are reused when their
            // lengths already match, and replaced with zero-filled arrays only when the requested
            // size differs.
            try {
            if ((surface.X == null) || (surface.X.GetLength(0) != width)) {
                double[] xValues = new double[width];
                xValues.Initialize();
                surface.X = xValues;
            }
            if ((surface.Y == null) || (surface.Y.GetLength(0) != height)) {
                double[] yValues = new double[height];
                yValues.Initialize();
                surface.Y = yValues;
            }
            if ((surface.Z == null) || (surface.Z.GetLength(1) != height) || (surface.Z.GetLength(0) != width)) {
                double[,] zValues = new double[width, height];
                zValues.Initialize();
                surface.Z = zValues;
            }
            // Shift of the requested window centre from this frame's own centre, in mm. Both
            // resampling branches run only when this shift is exactly zero.
            double xShift = xOffCenter - mXOffCenter;
            double yShift = yOffCenter - mYOffCenter;
            short[,] pixels = Pixel;
            double shutterTime = ShutterTime;
            double gain = Gain_dB;
            // Converts gain from decibels to a linear factor, 10^(dB/20). For example, 20 dB gives
            // 10 and 0 dB gives 1.
            gain = Math.Pow(10.0, gain * 0.05);
            // Integer pixel steps per output cell. For a 640x480 frame sampled to 320x240, colStep
            // = 2, rowStep = 2 and binSize = 4.
            int colStep = mWidth / width;
            int rowStep = mHeight / height;
            int binSize = rowStep * colStep;
            // Physical size of one output cell. With 0.01 mm pixels and a step of 2, each cell
            // spans 0.02 mm.
            double cellWidth = mPixelWidth * colStep;
            double cellHeight = mPixelHeight * rowStep;
            // Both operands are ints, so the offset is truncated before conversion. With mWidth =
            // 640 and width = 320, (639)/(640) gives 0, so sampling takes the first pixel of each
            // bin.
            double colCenter = (mWidth - 1) / (2 * width);
            double rowCenter = (mHeight - 1) / (2 * height);
            // Converts counts above zero into scaled intensity. For example, a multiplier of 1,
            // shutter time 0.01 and gain factor 10 give scale = 1/0.01/10*100 = 1000.
            double scale = mEnergyDensityMultiplier * (1.0 / shutterTime / gain) * 100.0;
            if (method == ScalingMethod.Decimation) {
                // Values are filled only when there is no shift, the requested size equals the
                // frame size times the scale factor (640 * 0.5 rounds to 320), and the frame
                // divides evenly into cells. Otherwise the surface keeps its previous or zero
                // values but is still marked fresh.
                if ((xShift == 0.0) && (yShift == 0.0) && (width == System.Math.Round(mWidth * scaleWidth))) {
                    if ((height == System.Math.Round(mHeight * scaleHeight)) && (mWidth % width == 0) && (mHeight % height == 0)) {
                        // X positions are centred on zero and increase left to right. For width
                        // 320 and cell 0.02 mm, they run from -3.19 to +3.19 mm.
                        double x = -xShift - ((width - 1) * cellWidth * 0.5);
                        for (int col = 0; col < width; col++) {
                            surface.X[col] = x;
                            x = x + cellWidth;
                        }
                        // Y positions start at the top edge with the largest value and decrease
                        // downward, because pixel rows count down from the top of the image.
                        double y = (height - 1) * cellHeight * 0.5 + yShift;
                        for (int row = 0; row < height; row++) {
                            surface.Y[row] = y;
                            y = y - cellHeight;
                        }
                        for (int row = 0; row < height; row++) {
                            // Sampling takes one pixel per cell, at the start of each bin plus the
                            // truncated centre offset.
                            int pixelRow = (int)(row * rowStep + rowCenter);
                            for (int col = 0; col < width; col++) {
                                // Z is indexed [column, row] while the pixel array is indexed
                                // [row, column]. The zero level is subtracted before scaling, so
                                // pixels below it give negative values.
                                surface.Z[col, row] = (pixels[pixelRow, (int)(col * colStep + colCenter)] - ZeroLevel) * scale;
                            }
                        }
                    }
                }
            } else if (method == ScalingMethod.Averaging) {
                if ((xShift == 0.0) && (yShift == 0.0) && (width == System.Math.Round(mWidth * scaleWidth))) {
                    if ((height == System.Math.Round(mHeight * scaleHeight)) && (mWidth % width == 0) && (mHeight % height == 0)) {
                        double x = -xShift - ((width - 1) * cellWidth * 0.5);
                        for (int col = 0; col < width; col++) {
                            surface.X[col] = x;
                            x = x + cellWidth;
                        }
                        double y = (height - 1) * cellHeight * 0.5 + yShift;
                        for (int row = 0; row < height; row++) {
                            surface.Y[row] = y;
                            y = y - cellHeight;
                        }
                        for (int row = 0; row < height; row++) {
                            for (int col = 0; col < width; col++) {
                                // The int sum cannot overflow for practical bin sizes, since each
                                // short pixel adds at most 32767.
                                int sum = 0;
                                for (int binRow = 0; binRow < rowStep; binRow++) {
                                    int pixelRow = binRow + row * rowStep;
                                    for (int binCol = 0; binCol < colStep; binCol++) {
                                        sum = pixels[pixelRow, col * colStep + binCol] + sum;
                                    }
                                }
                                // The sum is converted to double before division, so a 2x2 bin
                                // summing to 10 gives 2.5 before the zero level is removed.
                                surface.Z[col, row] = (((double)sum / binSize) - ZeroLevel) * scale;
                            }
                        }
                    }
                }
            }
            // Marks the entry fresh and releases the writer lock taken inside the loop, unblocking
            // any readers that waited on this key.
            entry.Age = 0;
            } finally {
            entry.Lock.ReleaseWriterLock();
            }
            return surface;
        }

        /// <summary>
        /// Calculate the Two-dimensional "Tophat" power of the laser beam
        /// </summary>
        /// <param name="thresholdFraction">The cutoff fraction below which pixels are ignored.</param>
        /// <returns>The plateau's width and height (half-peak chords), power-density statistics and effective area.</returns>
        public TwoDTopHatResults GetTwoDTopHat(double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            // Full-frame extent in mm: ColtoX(0) is the left edge and RowtoY(0) is the top edge,
            // which has the largest Y. The last column and last row give the right and bottom
            // edges. The same pattern appears in the other full-frame wrappers below.
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetTwoDTopHat(thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the Two-dimensional "Gaussian" fit of the laser beam.
        /// </summary>
        /// <param name="axis">The fit axis.</param>
        /// <param name="thresholdFraction">The cutoff fraction below which pixels are ignored.</param>
        /// <returns>The horizontal and vertical waist sizes, which are both twice the sigma
        /// in x and y in the prior (two dimensional Hermite-Gaussian) fit.</returns>
        public TwoDGaussianResults GetTwoDGaussian(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetTwoDGaussian(axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Perform a gaussian fit of the profile points of the laser beam.  
        /// </summary>
        /// <param name="dProfile">The source data array.  X values in the first dimension, 0, and Y values in the second dimension, 1.</param>
        /// <returns>Waist sizes (sigma*2), Amplitude, Residuals, and several other intermediate values.</returns>
        public OneDGaussianResults GetOneDGaussian(double[,] dProfile, Axis axis, ProfileType profile, double offx, double offy, ModulationTypeEnum modulation_type, double dCursorPosition, [MarshalAs(UnmanagedType.U1)] bool bSubstractBaseline) {
            double fMaxY, fMaxX, fMinY, fMinX;
            // Supplies only the frame extent; the profile data and fit choices pass through
            // unchanged to the region overload.
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetOneDGaussian(dProfile, axis, profile, offx, offy, modulation_type, dCursorPosition, bSubstractBaseline, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets the line profile of a rectangular region of interest of the 2D image.
        /// </summary>
        /// <param name="axis">The axis, which decides whether we are getting a horizontal or vertical profile.</param>
        /// <param name="offsetX">The anchor location's X.</param>
        /// <param name="offsetY">The anchor location's Y.</param>
        /// <returns>Two dimensional array, x and y points.</returns>
        public double[,] GetLineProfile(Axis axis, ref double offsetX, ref double offsetY) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // offsetX and offsetY pass by reference to the region overload, so any change it makes
            // to the anchor reaches the caller.
            return (GetLineProfile(axis, ref offsetX, ref offsetY, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets the line profile along the major or minor axis of a rectangular region of interest of the 2D image.
        /// </summary>
        /// <returns>Two dimensional array, x and y points.</returns>
        public double[,] GetMajorMinorLineProfile() {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // No anchor or axis argument is taken here; only the full-frame rectangle is supplied
            // to the region overload.
            return (GetMajorMinorLineProfile(fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets a line profile perpendicular to the Y = X axis.
        /// </summary>
        /// <param name="offsetX">Anchor position x coordinate.</param>
        /// <param name="offsetY">Anchor position y coordinate.</param>
        /// <returns>The data profile.</returns>
        public double[,] GetXYLineProfile(ref double offsetX, ref double offsetY) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // The anchor passes by reference so the region overload can report where the line was
            // actually placed.
            return (GetXYLineProfile(ref offsetX, ref offsetY, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets a summed intensity profile along the given axis.
        /// </summary>
        /// <param name="axis">The axis, which decides whether we are getting a horizontal or vertical profile.</param>
        /// <returns>The data profile.</returns>
        public double[,] GetSumProfile(Axis axis) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetSumProfile(axis, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets the single centroid position of a rectangular region of interest of the 2D image.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <param name="leftX">X coordinate of the left edge of the region.</param>
        /// <param name="topY">Y coordinate of the top edge of the region.</param>
        /// <param name="rightX">X coordinate of the right edge of the region.</param>
        /// <param name="bottomY">Y coordinate of the bottom edge of the region.</param>
        /// <returns>The full-precision X or Y coordinate for the centroid.</returns>
        public double GetCentroidLocation(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            int iMin, jMin, iMax, jMax;
            // Millimetre edges are rounded to pixel indices with Math.Round, which by default
            // rounds halves to even. The indices pass by reference so AxisCentroidPosition may
            // adjust them.
            iMin = XtoCol(leftX);
            jMin = YtoRow(topY);
            iMax = XtoCol(rightX);
            jMax = YtoRow(bottomY);
            return (AxisCentroidPosition(axis, thresholdFraction, ref iMin, ref jMin, ref iMax, ref jMax));
        }

        /// <summary>
        /// Gets the single centroid position of a rectangular region of interest of the 2D image.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The full-precision X or Y coordinate for the centroid.</returns>
        public double GetCentroidLocation(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetCentroidLocation(axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }
        /// <summary>
        /// Gets the location of the peak intensity along the given axis in mm.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <returns>The X or Y location in millimeters.</returns>
        public double GetPeakLocation(Axis axis) {
            // Uses the same age-checked cache as Get3DSurface, with one key per axis such as
            // "PeakLocationX". Each axis key caches a DPoint holding both coordinates, and only
            // the requested one is returned.
            DataStruct entry;
            DPoint point;
            string key;
            string[] key_array = new string[2];
            key_array[0] = "PeakLocation";
            key_array[1] = axis.ToString();
            CheckBackgroundSubtractionValid();
            key = string.Concat(key_array);
            while (true) {
                if (mSDataCache.ContainsKey(key)) {
                    entry = (DataStruct)mSDataCache[key];
                    entry.Lock.AcquireReaderLock(1000);
                    point = (DPoint)entry.Data;
                    if (entry.Age == 0) {
                        entry.Lock.ReleaseReaderLock();
                        if (axis == Axis.X) {
                            return point.X;
                        } else if (axis == Axis.Y) {
                            return point.Y;
                        }
                    }
                    entry.Lock.ReleaseReaderLock();
                    entry.Lock.AcquireWriterLock(1000);
                    if (entry.Age != 0) break;
                    entry.Lock.ReleaseWriterLock();
                    if (axis == Axis.X) {
                        return point.X;
                    } else if (axis == Axis.Y) {
                        return point.Y;
                    }
                    break;
                } else {
                    point = new DPoint();
                    entry = new DataStruct();
                    entry.Lock.AcquireWriterLock(1000);
                    entry.Data = point;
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
            // The peak index comes from the separately cached PeakPosition. It is converted to mm,
            // with column mapping to X and row mapping to Y.
            try {
            IPoint peak = PeakPosition;
            point.X = ColtoX(peak.I);
            point.Y = RowtoY(peak.J);
            entry.Data = point;
            entry.Age = 0;
            } finally {
            entry.Lock.ReleaseWriterLock();
            }
            if (axis == Axis.X) {
                return point.X;
            } else if (axis == Axis.Y) {
                return point.Y;
            }
            // Reached only for an axis that is neither X nor Y; the cache entry has still been
            // filled and marked fresh.
            return 0.0;
        }

        /// <summary>
        /// Calculate the ellipticity.
        /// </summary>
        /// <param name="aligned">The coordinate rotation.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The ellipticity, which should be 1.0 for circular spots, and larger for elliptical spots.</returns>
        public double GetEllipticity(AxisAligned aligned, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // Forwards the alignment choice and threshold along with the full-frame rectangle to
            // the region overload.
            return (GetEllipticity(aligned, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the beam width for a single axis.
        /// </summary>
        /// <param name="axis">The axis we are measuring along.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>Value is 2 * w, w = 2 * sigma (the four-sigma scale).</returns>
        public double GetBeamWidth(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // Returns the region overload's result unchanged; the doc comment gives it as 2 * w.
            return (GetBeamWidth(axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the azimuth angle in radians relative to the first long side of the camera (theta t on M2 test sheet).
        /// </summary>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The azimuth angle in radians.</returns>
        public double GetAzimuthAngle(double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetAzimuthAngle(thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the mixed moment of the data.
        /// </summary>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The results of the mixed moment function.</returns>
        public double GetMixedMoment(double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetMixedMoment(thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the sigma square (variance) of the data.
        /// </summary>
        /// <param name="axis">The axis we are measuring along.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The results of the sigma square function.</returns>
        public double GetSigmaSquare(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetSigmaSquare(axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// This function transforms an XY point measured in the Major-Minor coordinate space (the tilted
        /// coordinate system that aligns with the elliptical spot).  This reports the coordinates in the
        /// Cartesian coordinate system used by the CCD camera.
        /// </summary>
        /// <param name="dpMajMin">The point in major and minor space.</param>
        /// <param name="dpCenter">The coordinates of the tilted axis system.</param>
        /// <param name="dAngle">The rotation angle.</param>
        /// <param name="dpTransformed">Receives the transformed point.</param>
        public void TransformFromMajorMinor(DPoint dpMajMin, DPoint dpCenter, double dAngle, DPoint dpTransformed) {
            // Rotates the point about dpCenter by dAngle radians, counter-clockwise for a positive
            // angle in a Y-up system. With centre (0,0), point (1,0) and angle pi/2, the result is
            // (0,1). dpTransformed must be a non-null, caller-owned object that receives the
            // result.
            dpTransformed.X = Math.Cos(dAngle) * (dpMajMin.X - dpCenter.X) - Math.Sin(dAngle) * (dpMajMin.Y - dpCenter.Y) + dpCenter.X;
            dpTransformed.Y = Math.Cos(dAngle) * (dpMajMin.Y - dpCenter.Y) + Math.Sin(dAngle) * (dpMajMin.X - dpCenter.X) + dpCenter.Y;
        }

        /// <summary>
        /// Calculate the four-sigma beam width.
        /// </summary>
        /// <param name="axis">The axis we are measuring along.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <param name="leftX">The left edge of the image to measure.</param>
        /// <param name="topY">The top edge of the image to measure.</param>
        /// <param name="rightX">The right edge of the image to measure.</param>
        /// <param name="bottomY">The bottom edge of the image to measure.</param>
        /// <returns>The four-sigma beam width in millimeters.</returns>
        public double GetFourSigma(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            // Four times the square root of the variance. A variance of 0.01 mm squared gives 0.4
            // mm.
            return Math.Sqrt(GetSigmaSquare(axis, thresholdFraction, leftX, topY, rightX, bottomY)) * 4.0;
        }

        /// <summary>
        /// Calculate the four-sigma beam width.
        /// </summary>
        /// <param name="axis">The axis we are measuring along.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The four-sigma beam width in millimeters.</returns>
        public double GetFourSigma(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (GetFourSigma(axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }
        /// <summary>
        /// Calculate the knife-edge waist width.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <param name="leftX">X coordinate of the left edge of the region.</param>
        /// <param name="topY">Y coordinate of the top edge of the region.</param>
        /// <param name="rightX">X coordinate of the right edge of the region.</param>
        /// <param name="bottomY">Y coordinate of the bottom edge of the region.</param>
        /// <returns>The waist width, in millimeters.</returns>
        public double GetKnifeEdge(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            // The false flag makes KnifeEdgeWidthCenter return the width; GetKnifeEdgeCenter
            // passes true to get the centre instead.
            return (KnifeEdgeWidthCenter(false, axis, thresholdFraction, leftX, topY, rightX, bottomY));
        }

        /// <summary>
        /// Calculate the knife-edge waist width.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>The waist width, in millimeters.</returns>
        public double GetKnifeEdge(Axis axis, double thresholdFraction) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            return (KnifeEdgeWidthCenter(false, axis, thresholdFraction, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Calculate the knife-edge waist position.
        /// </summary>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <param name="leftX">X coordinate of the left edge of the region.</param>
        /// <param name="topY">Y coordinate of the top edge of the region.</param>
        /// <param name="rightX">X coordinate of the right edge of the region.</param>
        /// <param name="bottomY">Y coordinate of the bottom edge of the region.</param>
        /// <returns>The knife-edge waist position, in millimeters.</returns>
        public double GetKnifeEdgeCenter(Axis axis, double thresholdFraction, double leftX, double topY, double rightX, double bottomY) {
            // The true flag selects the knife-edge centre position rather than the width.
            return (KnifeEdgeWidthCenter(true, axis, thresholdFraction, leftX, topY, rightX, bottomY));
        }

        /// <summary>
        /// Gets the width of the spot containing the list percentage parameter in millimeters.
        /// </summary>
        /// <param name="percent">For example, give the 86 percent width value as 86.  </param>
        /// <param name="axis">The axis.  X or Y.</param>
        /// <returns>The width of the spot in millimeters for the given X or Y.</returns>
        public double GetPercentOfPeak(double percent, Axis axis) {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // The percent argument is a percentage, for example 86 or 13.5335, and passes
            // unchanged to the region overload.
            return (GetPercentOfPeak(percent, axis, fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Gets the two-dimensional peak to average ratio.
        /// </summary>
        /// <returns>The peak to average ratio.</returns>
        public double Get2DPeakToAverage() {
            double fMaxY, fMaxX, fMinY, fMinX;
            fMinX = ColtoX(0);
            fMinY = RowtoY(0);
            fMaxX = ColtoX(Pixel.GetLength(1) - 1);
            fMaxY = RowtoY(Pixel.GetLength(0) - 1);
            // Full-frame form of the 2D peak-to-average ratio; the region overload does the
            // computation.
            return (Get2DPeakToAverage(fMinX, fMinY, fMaxX, fMaxY));
        }

        /// <summary>
        /// Load a VideoFrame object using the .NET SerializationInfo object and a StreamingContext object.
        /// </summary>
        protected VideoFrame(SerializationInfo info, StreamingContext context) : base(info, context) {
            // Entries are read in the same order and under the same names that GetObjectData
            // writes them. The Reserved values are read and discarded but must stay present in
            // both places, or deserialization fails on a missing name.
            mSubtractBackgroundError = null;
            info.GetInt32("Reserved16");
            info.GetInt32("Reserved17");
            info.GetValue("Reserved18", typeof(Object));
            info.GetValue("Reserved19", typeof(Object));
            mRawBytesPerRow = info.GetInt32("RawBytesPerRow");
            mRawZeroLevel = info.GetDouble("RawZeroLevel");
            mTicks = info.GetInt32("Ticks");
            // The cache is rebuilt empty, with the synchronized wrapper over the same list,
            // because cached results are not serialized.
            mDataCache = new System.Collections.SortedList();
            mSDataCache = System.Collections.SortedList.Synchronized(mDataCache);
            mBackgroundFrame = (BackgroundFrame)info.GetValue("BackgroundFrame", typeof(BackgroundFrame));
            info.GetInt32("Reserved20");
            info.GetInt32("Reserved21");
            info.GetValue("Reserved22", typeof(Object));
            info.GetValue("Reserved23", typeof(Object));
        }

        /// <summary>
        /// Initialize a new instance of the VideoFrame object.
        /// </summary>
        public VideoFrame() {
            // mSDataCache is a synchronized wrapper around mDataCache. Both refer to the same
            // underlying list, so entries added through either are visible through the other.
            mSubtractBackgroundError = null;
            mDataCache = new System.Collections.SortedList();
            mSDataCache = System.Collections.SortedList.Synchronized(mDataCache);
        }

        /// <summary>
        /// Do a shallow copy of the VideoFrame object.
        /// </summary>
        /// <returns>The shallow copy.</returns>
        public VideoFrame ShallowCopy() {
            // MemberwiseClone copies references, so the copy shares the pixel array, the
            // background frame, both cache lists and the cached IPoint objects with the original.
            return (VideoFrame)base.MemberwiseClone();
        }

        /// <summary>
        /// The synchronized SortedList that caching is done with.
        /// </summary>
        public System.Collections.SortedList DataCache { get { return (mSDataCache); } }
        /// <summary>
        /// The pixel array.
        /// </summary>
        virtual public short[,] Pixel {
            // This getter always returns null while the setter stores into mPixel. Every
            // full-frame wrapper dereferences Pixel, so those calls need a getter that returns the
            // array.
            get {
                return (null);
            }
            set {
                mPixel = value;
            }
        }

        /// <summary>
        /// The zero signal level.
        /// </summary>
        public double ZeroLevel { get { if (mPixelValid) { return (mZeroLevel); } else { return (mRawZeroLevel); } } set { mZeroLevel = value; } }
        /// <summary>
        /// The raw zero signal level.
        /// </summary>
        public double RawZeroLevel { get { return (mRawZeroLevel); } set { mRawZeroLevel = value; } }
        /// <summary>
        /// Bytes per row of raw pixel data.
        /// </summary>
        public int RawBytesPerRow { get { return (mRawBytesPerRow); } set { mRawBytesPerRow = value; } }
        /// <summary>
        /// Ticks per acquisition frame.
        /// </summary>
        public int Ticks { get { return (mTicks); } set { mTicks = value; } }
        /// <summary>
        /// True if the pixel data is valid.
        /// </summary>
        public bool PixelValid { [return: MarshalAs(UnmanagedType.U1)] get { return (mPixelValid); } [param: MarshalAs(UnmanagedType.U1)] set { mPixelValid = value; } }
        /// <summary>
        /// True if the background should be subtracted.
        /// </summary>
        public bool SubtractBackground { [return: MarshalAs(UnmanagedType.U1)] get { return (mSubtractBackground); } [param: MarshalAs(UnmanagedType.U1)] set { mSubtractBackground = value; } }
        /// <summary>
        /// The background frame is the frame to be subtracted.
        /// </summary>
        public BackgroundFrame Background_Frame { get { return (mBackgroundFrame); } set { mBackgroundFrame = value; } }

        /// <summary>
        /// Gets the location of the peak intensity.
        /// </summary>
        /// <returns>The location of the peak intensity in pixel coordinates in columns and rows.</returns>
        public IPoint PeakPosition {
            // The result is cached until FinishWrite clears mPeakPositionValid. The same IPoint
            // instance is reused and overwritten, so a caller holding an earlier result sees it
            // change on recomputation.
            get {
                if (mPeakPositionValid) { return (mPeakPosition); }
                IPoint pkpt;
                int x1, x2;
                int y2, y1;
                x1 = 0;
                y1 = 0;
                // The search covers the whole frame: columns from the second array dimension and
                // rows from the first.
                x2 = Pixel.GetLength(1) - 1;
                y2 = Pixel.GetLength(0) - 1;
                pkpt = PointPeakPosition(ref x1, ref y1, ref x2, ref y2);
                if (mPeakPosition == null) {
                    mPeakPosition = new IPoint();
                }
                mPeakPosition.I = pkpt.I;
                mPeakPosition.J = pkpt.J;
                mPeakPositionValid = true;
                return (mPeakPosition);
            }
        }

        /// <summary>
        /// Finds the peak location.
        /// </summary>
        /// <param name="leftX">The left edge of the frame to look in.</param>
        /// <param name="topY">The top edge of the frame to look in.</param>
        /// <param name="rightX">The right edge of the frame to look in.</param>
        /// <param name="bottomY">The bottom edge of the frame to look in.</param>
        /// <returns>The index x and y location (column and row) in pixel units.</returns>
        public IPoint PointPeakPosition(double leftX, double topY, double rightX, double bottomY) {
            // topY maps to the smaller row index, because Y decreases as the row increases.
            int x1, x2;
            int y1, y2;
            x1 = XtoCol(leftX);
            y1 = YtoRow(topY);
            x2 = XtoCol(rightX);
            y2 = YtoRow(bottomY);
            return (PointPeakPosition(ref x1, ref y1, ref x2, ref y2));
        }

        /// <summary>
        /// Resets all cached values.  Used externally after a frame of laser image data has been read.
        /// </summary>
        public void FinishWrite() {
            // Clears the pixel, peak, centroid and background-subtracted flags, and raises the Age
            // of every surface and peak-location cache entry.
            mPixelValid = false;
            mPeakPositionValid = false;
            mCentroidPositionValid = false;
            mBackgroundSubtracted = false;
            AgeCachedData();
        }

        /// <summary>
        /// Raises the Age of every surface and peak-location cache entry, so each is recomputed on
        /// its next request.
        /// </summary>
        private void AgeCachedData() {
            lock (mDataCache.SyncRoot) {
                for (int ix = 0; ix < mDataCache.Count; ix++) {
                    DataStruct Item = (DataStruct)(mDataCache.GetByIndex(ix));
                    Item.Age++;
                }
            }
        }

        /// <summary>
        /// Get the key values of the invoking VideoFrame.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context) {
            // Writes the base-class data first, then this class's values in a fixed order with
            // Reserved placeholders. The serialization constructor must read back the same names.
            base.GetObjectData(info, context);
            info.AddValue("Reserved16", 0);
            info.AddValue("Reserved17", 0);
            info.AddValue("Reserved18", null, typeof(object));
            info.AddValue("Reserved19", null, typeof(object));
            info.AddValue("RawBytesPerRow", mRawBytesPerRow);
            info.AddValue("RawZeroLevel", mRawZeroLevel);
            info.AddValue("Ticks", mTicks);
            info.AddValue("BackgroundFrame", mBackgroundFrame);
            info.AddValue("Reserved20", 0);
            info.AddValue("Reserved21", 0);
            info.AddValue("Reserved22", null, typeof(object));
            info.AddValue("Reserved23", null, typeof(object));
        }

        /// <summary>
        /// Gets the axis summed intensity profile between given coordinates.
        /// </summary>
        /// <param name="axis">Which axis to get the summed intensity profile for.</param>
        /// <param name="thresholdFraction">The cutoff fraction.  Usually the background level, such as 0.003.</param>
        /// <returns>An array of the integer sums for the given axis, horizontal or vertical.</returns>
        protected int[,] GetSum(Axis axis, double thresholdFraction) {
            // Covers the whole frame in pixel indices; the bounds pass by reference to the region
            // overload.
            int iMin, jMin;
            int iMax, jMax;
            iMin = 0;
            jMin = 0;
            iMax = Pixel.GetLength(1) - 1;
            jMax = Pixel.GetLength(0) - 1;
            return (GetSum(axis, thresholdFraction, ref iMin, ref jMin, ref iMax, ref jMax));
        }

        /// <summary>
        /// Gets the centroid position.
        /// </summary>
        /// <returns>The column and row indices (in a IPoint object) of the center of the laser cross-section.</returns>
        protected IPoint CentroidPosition {
            // Cached until FinishWrite clears mCentroidPositionValid. It uses a fixed 0.007
            // threshold rather than a caller-supplied one.
            get {
                if (mCentroidPositionValid) { return (mCentroidPosition); }
                int j;
                int i;
                double frac_x;
                double frac_y;
                frac_x = GetCentroidLocation(Axis.X, 0.007);
                // The centroid in mm is rounded back to a pixel index and clamped to 0..mWidth-1,
                // so the result is always a valid column even if the centroid lies outside the
                // frame.
                i = XtoCol(frac_x);
                if (i < 0) { i = 0; }
                if (i > mWidth - 1) { i = mWidth - 1; }
                frac_y = GetCentroidLocation(Axis.Y, 0.007);
                // Same rounding and clamping for the row, limited to 0..mHeight-1.
                j = YtoRow(frac_y);
                if (j < 0) { j = 0; }
                if (j > mHeight - 1) { j = mHeight - 1; }
                if (mCentroidPosition == null) {
                    mCentroidPosition = new IPoint();
                }
                mCentroidPosition.I = i;
                mCentroidPosition.J = j;
                mCentroidPositionValid = true;
                return (mCentroidPosition);
            }
        }

        /// <summary>
        /// Finds the centroid given the range of values of the pixels between given axis coordinates.
        /// </summary>
        /// <param name="leftX">The left edge of the measurement region.</param>
        /// <param name="topY">The top edge of the measurement region.</param>
        /// <param name="rightX">The right edge of the measurement region.</param>
        /// <param name="bottomY">The bottom edge of the measurement region.</param>
        /// <returns>The values returned in this structure are given in pixel columns and rows instead of millimeters.</returns>
        protected IPoint PointCentroidPosition(double leftX, double topY, double rightX, double bottomY) {
            // Unlike CentroidPosition, the result is not cached, and a new IPoint is returned on
            // each call. It uses the same fixed 0.007 threshold.
            IPoint centroid;
            int j;
            int i;
            double centroidX;
            double centroidY;
            centroidX = GetCentroidLocation(Axis.X, 0.007, leftX, topY, rightX, bottomY);
            i = XtoCol(centroidX);
            if (i < 0) { i = 0; }
            if (i > mWidth - 1) { i = mWidth - 1; }
            centroidY = GetCentroidLocation(Axis.Y, 0.007, leftX, topY, rightX, bottomY);
            j = YtoRow(centroidY);
            if (j < 0) { j = 0; }
            if (j > mHeight - 1) { j = mHeight - 1; }
            centroid = new IPoint();
            centroid.I = i;
            centroid.J = j;
            return (centroid);
        }

        /// <summary>
        /// Subtract the background (dark image).
        /// </summary>
        virtual protected void SubtractTheBackground() {
        }

        /// <summary>
        /// Checks the background subtracted flag, and makes sure the data in the cache is valid based on the state of that flag.
        /// </summary>
        protected void CheckBackgroundSubtractionValid() {
            // Runs only when the pixels are marked valid and the subtracted state differs from the
            // requested one. It then raises every entry's Age, marks the pixels invalid and clears
            // the subtracted flag, so ZeroLevel falls back to the raw level.
            if (mPixelValid && (mBackgroundSubtracted != mSubtractBackground)) {
                AgeCachedData();
                mPixelValid = false;
                mBackgroundSubtracted = false;
            }
        }

        /// <summary>
        /// Finds the profile's maximum in row 1, then walks outward from it while values stay at or
        /// above 0.135335 of the peak. It returns the peak divided by the mean of that contiguous
        /// run. For values 5, 20, 100, 40, 10, the threshold is 13.53 and the run is 20, 100, 40.
        /// The mean is 53.33, so the result is 1.875.
        /// </summary>
        private double GetPeakToAverage() {
            int iMin;
            int iMax;
            iMax = mdExpandedProfile.GetUpperBound(1);
            iMin = mdExpandedProfile.GetLowerBound(1);
            int k;
            int l;
            int i;
            double sum;
            int peakIndex;
            double peak;
            double threshold;
            sum = 0.0;
            peakIndex = 0;
            peak = -1.0;
            // Ensures iMin <= iMax before scanning.
            if (iMax < iMin) {
                i = iMax;
                iMax = iMin;
                iMin = i;
            }
            for (i = iMin; i <= iMax; i++) {
                if (peak < mdExpandedProfile[1, i]) {
                    peak = mdExpandedProfile[1, i];
                    peakIndex = i;
                }
            }
            // If no value falls below the threshold on a side, iMin or iMax stays at the array
            // bound and the run extends to the end.
            threshold = peak * 0.135335;
            for (k = peakIndex; k >= iMin; k--) {
                if (!(mdExpandedProfile[1, k] >= threshold)) {
                    iMin = k + 1;
                    break;
                }
                sum = mdExpandedProfile[1, k] + sum;
            }
            for (l = peakIndex + 1; l <= iMax; l++) {
                if (!(mdExpandedProfile[1, l] >= threshold)) {
                    iMax = l - 1;
                    break;
                }
                sum = mdExpandedProfile[1, l] + sum;
            }
            return (peak / (sum / (iMax - iMin + 1)));
        }

        /// <summary>
        /// Converts a position in mm to a column of mdExpandedProfile, assuming points are spaced
        /// exactly one pixel width (X) or pixel height (Y) apart. When positions decrease along the
        /// array, it counts back from the last index.
        /// </summary>
        private int GetIndexOfValue(Axis axis, double dVal) {
            int iRetval;
            int max;
            int index;
            int min;
            double deltaX;
            min = mdExpandedProfile.GetLowerBound(1);
            max = mdExpandedProfile.GetUpperBound(1);
            if (axis == Axis.Y) { deltaX = PixelHeight; } else { deltaX = PixelWidth; }
            if (mdExpandedProfile[0, min] > mdExpandedProfile[0, max]) {
                iRetval = (int)(max - (Math.Abs(dVal - mdExpandedProfile[0, max])) / deltaX);
            } else {
                // For example, a first position of -1.0 mm, 0.01 mm spacing and dVal = -0.955 give
                // 0.045/0.01 = 4.5, truncated to index 4.
                iRetval = (int)((Math.Abs(dVal - mdExpandedProfile[0, min])) / deltaX);
            }
            // The index is clamped to 0..max. When it is below max, the next index is taken if its
            // position lies below dVal.
            if (iRetval < 0) {
                iRetval = 0;
            }
            if (iRetval > max) {
                iRetval = max;
            } else if (iRetval < max) {
                index = iRetval + 1;
                if ((mdExpandedProfile[0, index] - dVal) < (dVal - mdExpandedProfile[0, index])) {
                    iRetval = index;
                }
            }
            return (iRetval);
        }

        /// <summary>
        /// Modulation in percent at the profile point nearest dPosition, measured against the
        /// reference in the last row. A reference of 200 and a value of 150 give 25.
        /// </summary>
        private double GetModulationAtCursor(Axis axis, double dPosition) {
            int index3;
            int max;
            index3 = GetIndexOfValue(axis, dPosition);
            max = mdExpandedProfile.GetUpperBound(0);
            return ((mdExpandedProfile[max, index3] - mdExpandedProfile[1, index3]) * 100.0 / mdExpandedProfile[max, index3]);
        }

        /// <summary>
        /// Scans every profile point between dCentroid - dWidth/2 and dCentroid + dWidth/2. It
        /// returns the signed modulation with the smallest magnitude and writes that point's
        /// position through dPosition, which must point to writable storage.
        /// </summary>
        private unsafe double GetBestModulation(Axis axis, double dCentroid, double dWidth, double* dPosition) {
            int max;
            int index3;
            int index1;
            int index2;
            double sideband;
            int bestside;
            double deltaside;
            double halfWidth;
            halfWidth = dWidth * 0.5;
            index1 = GetIndexOfValue(axis, halfWidth + dCentroid);
            index2 = GetIndexOfValue(axis, dCentroid - halfWidth);
            max = mdExpandedProfile.GetUpperBound(0);
            // The two ends are swapped so the scan always runs upward, whether profile positions
            // rise or fall with the index.
            if (index1 < index2) {
                index3 = index1;
                index1 = index2;
                index2 = index3;
            }
            bestside = index2;
            sideband = (mdExpandedProfile[max, index2] - mdExpandedProfile[1, index2]) * 100.0 / mdExpandedProfile[max, index2];
            for (index3 = index2 + 1; index3 <= index1; index3++) {
                deltaside = (mdExpandedProfile[max, index3] - mdExpandedProfile[1, index3]) * 100.0 / mdExpandedProfile[max, index3];
                if (Math.Abs(deltaside) < Math.Abs(sideband)) {
                    bestside = index3;
                    sideband = deltaside;
                }
            }
            *(dPosition) = mdExpandedProfile[0, bestside];
            return (sideband);
        }

        /// <summary>
        /// Same scan as GetBestModulation, but keeps the point whose modulation has the largest
        /// magnitude. Ties keep the earlier point.
        /// </summary>
        private unsafe double GetWorstModulation(Axis axis, double dCentroid, double dWidth, double* dPosition) {
            int max;
            int index3;
            int index1;
            int index2;
            double halfWidth;
            double sideband;
            int worstside;
            double deltaside;
            halfWidth = dWidth * 0.5;
            index1 = GetIndexOfValue(axis, halfWidth + dCentroid);
            index2 = GetIndexOfValue(axis, dCentroid - halfWidth);
            max = mdExpandedProfile.GetUpperBound(0);
            if (index1 < index2) {
                index3 = index1;
                index1 = index2;
                index2 = index3;
            }
            worstside = index2;
            sideband = (mdExpandedProfile[max, index2] - mdExpandedProfile[1, index2]) * 100.0 / mdExpandedProfile[max, index2];
            for (index3 = index2 + 1; index3 <= index1; index3++) {
                deltaside = (mdExpandedProfile[max, index3] - mdExpandedProfile[1, index3]) * 100.0 / mdExpandedProfile[max, index3];
                if (Math.Abs(deltaside) > Math.Abs(sideband)) {
                    worstside = index3;
                    sideband = deltaside;
                }
            }
            *(dPosition) = mdExpandedProfile[0, worstside];
            return (sideband);
        }

        /// <summary>
        /// Moves *IMin and *IMax so they bracket the positions Centroid - dLimit to Centroid +
        /// dLimit in row 0 of dProfile. The bReverseOrderX flag says whether positions fall as the
        /// index rises. Each bound first steps outward past its limit, then back inward. The
        /// results are clamped to 0..max.
        /// </summary>
        private unsafe void AdjustCompSpace(double[,] dProfile, [MarshalAs(UnmanagedType.U1)] bool bReverseOrderX, int* IMin, int* IMax, double Centroid, double dLimit) {
            double minvalue;
            double maxvalue;
            int max;
            max = dProfile.GetUpperBound(1);
            // With falling positions, IMin is the first index whose position is at or below
            // Centroid + dLimit, and IMax is the last index at or above Centroid - dLimit.
            if (bReverseOrderX) {
                maxvalue = Centroid + dLimit;
                if (dProfile[0, *(IMin)] < maxvalue) {
                    do {
                        *(IMin) = *(IMin) - 1;
                    } while (*(IMin) >= 0 && dProfile[0, *(IMin)] < maxvalue);
                    if (*(IMin) < 0) {
                        *(IMin) = 0;
                    }
                }
                if (dProfile[0, *(IMin)] > maxvalue) {
                    do {
                        *(IMin) = *(IMin) + 1;
                    } while (*(IMin) <= max && dProfile[0, *(IMin)] > maxvalue);
                    if (*(IMin) > max) {
                        *(IMin) = max;
                    }
                }
                minvalue = Centroid - dLimit;
                if (dProfile[0, *(IMax)] > minvalue) {
                    do {
                        *(IMax) = *(IMax) + 1;
                    } while (*(IMax) <= max && dProfile[0, *(IMax)] > minvalue);
                    if (*(IMax) > max) {
                        *(IMax) = max;
                    }
                }
                if (dProfile[0, *(IMax)] < minvalue) {
                    do {
                        *(IMax) = *(IMax) - 1;
                    } while (*(IMax) >= 0 && dProfile[0, *(IMax)] < minvalue);
                    if (*(IMax) < 0) {
                        *(IMax) = 0;
                    }
                }
            } else {
                // With rising positions and points 0, 0.1, ..., 1.0, Centroid 0.5 and dLimit 0.2,
                // IMin ends at index 3 (0.3) and IMax at index 7 (0.7).
                minvalue = Centroid - dLimit;
                if (dProfile[0, *(IMin)] > minvalue) {
                    do {
                        *(IMin) = *(IMin) - 1;
                    } while (*(IMin) >= 0 && dProfile[0, *(IMin)] > minvalue);
                    if (*(IMin) < 0) {
                        *(IMin) = 0;
                    }
                }
                if (dProfile[0, *(IMin)] < minvalue) {
                    do {
                        *(IMin) = *(IMin) + 1;
                    } while (*(IMin) <= max && dProfile[0, *(IMin)] < minvalue);
                    if (*(IMin) > max) {
                        *(IMin) = max;
                    }
                }
                maxvalue = Centroid + dLimit;
                if (dProfile[0, *(IMax)] < maxvalue) {
                    do {
                        *(IMax) = *(IMax) + 1;
                    } while (*(IMax) <= max && dProfile[0, *(IMax)] < maxvalue);
                    if (*(IMax) > max) {
                        *(IMax) = max;
                    }
                }
                if (dProfile[0, *(IMax)] > maxvalue) {
                    do {
                        *(IMax) = *(IMax) - 1;
                    } while (*(IMax) >= 0 && dProfile[0, *(IMax)] > maxvalue);
                    if (*(IMax) < 0) {
                        *(IMax) = 0;
                    }
                }
            }
        }

        /// <summary>
        /// Projects the profile between IMin and IMax onto the first three Hermite polynomials
        /// under the weight exp(-X squared), where X = (position - Centroid)/Sigma. It then
        /// rescales *Amplitude so that the fitted Gaussian's zero-order projection equals the
        /// beam's. Finally, it computes the fit's first- and second-order terms with the rescaled
        /// amplitude. All pointers must reference writable storage.
        /// </summary>
        private unsafe void GetHermiteGaussianTerms(Axis axis, double* Amplitude, double Centroid, double Sigma, int IMin, int IMax, double* BeamHG0, double* BeamHG1, double* BeamHG2, double* FitHG1, double* FitHG2) {
            double X;
            double expoident;
            int i;
            double erfinv;
            double Integrand_Fit;
            double fitTerm;
            double[] XVal;
            double Integral_Fit2 = 0.0;
            double Integral_Fit1 = 0.0;
            double Integral2 = 0.0;
            double Integral1 = 0.0;
            double SSSum;
            *(BeamHG0) = 0.0;
            SSSum = 0.0;
            // XVal spans the whole profile so that IMin..IMax index it directly. It lets the
            // second loop reuse each X without recomputing it.
            XVal = new double[mdExpandedProfile.GetUpperBound(1) + 1];
            XVal.Initialize();
            if (axis == Axis.Y) {
                // Integrand_Fit is the point spacing divided by Sigma, the step of the sum in
                // units of X. For 0.01 mm pixels and Sigma = 0.5 mm, it is 0.02.
                erfinv = 1.0 / Sigma;
                Integrand_Fit = mPixelHeight * erfinv;
            } else {
                erfinv = 1.0 / Sigma;
                Integrand_Fit = mPixelWidth * erfinv;
            }
            for (i = IMin; i <= IMax; i++) {
                X = (mdExpandedProfile[0, i] - Centroid) * erfinv;
                XVal[i] = X;
                expoident = -(X * X);
                *(BeamHG0) = mdExpandedProfile[1, i] * Math.Exp(expoident) * Integrand_Fit + *(BeamHG0);
                Integral1 = mdExpandedProfile[1, i] * Math.Exp(expoident) * X * Integrand_Fit + Integral1;
                Integral2 = mdExpandedProfile[1, i] * Math.Pow(X, 2) * Math.Exp(expoident) * Integrand_Fit + Integral2;
                // SSSum is the zero-order projection of a Gaussian with the current amplitude. The
                // rescale below multiplies the amplitude by BeamHG0 / SSSum, which requires
                // BeamHG0 to be nonzero.
                SSSum = Math.Exp(expoident) * Math.Exp(expoident) * (*(Amplitude)) * Integrand_Fit + SSSum;
            }
            *(BeamHG1) = Integral1 * 2.0;
            *(BeamHG2) = Integral2 * 4.0 - *(BeamHG0) * 2.0;
            *(Amplitude) = *(Amplitude) / (SSSum / *(BeamHG0));
            // The second pass weights each point by exp(-2 X squared) times the updated amplitude,
            // giving the fitted curve's first- and second-order sums.
            for (i = IMin; i <= IMax; i++) {
                X = XVal[i];
                expoident = -(X * X);
                fitTerm = Math.Exp(expoident) * Math.Exp(expoident) * (*(Amplitude)) * X * Integrand_Fit;
                Integral_Fit1 = fitTerm + Integral_Fit1;
                Integral_Fit2 = fitTerm * X + Integral_Fit2;
            }
            *(FitHG1) = Integral_Fit1 * 2.0;
            *(FitHG2) = Integral_Fit2 * 4.0 - *(BeamHG0) * 2.0;
        }

        /// <summary>
        /// Finds where the straight line through the anchor at dAzimuthAngle crosses the region.
        /// The region is first limited to the frame, with Y increasing upward so topY is the larger
        /// value. The line meets the bottom and top edges, and an end moves to the left or right
        /// edge when the crossing falls outside. If the anchor is NaN or outside the region, both
        /// points are set to (0,0).
        /// </summary>
        private void EndPointsOnLine(double dAzimuthAngle, double dAnchorX, double dAnchorY, DPoint lower_mm, DPoint upper_mm, double leftX, double topY, double rightX, double bottomY) {
            double intercept;
            double invslope;
            double slope;
            if (leftX < ColtoX(0)) {
                leftX = ColtoX(0);
            }
            if (topY > RowtoY(0)) {
                topY = RowtoY(0);
            }
            if (rightX > ColtoX(Pixel.GetLength(1) - 1)) {
                rightX = ColtoX(Pixel.GetLength(1) - 1);
            }
            if (bottomY < RowtoY(Pixel.GetLength(0) - 1)) {
                bottomY = RowtoY(Pixel.GetLength(0) - 1);
            }
            if (!double.IsNaN(dAnchorX) && !double.IsNaN(dAnchorY) && !((dAnchorX < leftX) || (dAnchorX > rightX) || (dAnchorY < bottomY) || (dAnchorY > topY))) {
                // For example, a 45-degree angle, anchor (0,0) and region of plus or minus 1 mm
                // give slope 1 and intercept 0, so the ends are (-1,-1) and (1,1).
                slope = Math.Tan(dAzimuthAngle);
                intercept = dAnchorY - slope * dAnchorX;
                lower_mm.Y = bottomY;
                invslope = 1.0 / slope;
                lower_mm.X = (bottomY - intercept) * invslope;
                if (lower_mm.X > rightX) {
                    lower_mm.X = rightX;
                    lower_mm.Y = slope * rightX + intercept;
                } else if (lower_mm.X < leftX) {
                    lower_mm.X = leftX;
                    lower_mm.Y = slope * leftX + intercept;
                }
                upper_mm.Y = topY;
                upper_mm.X = (topY - intercept) * invslope;
                if (upper_mm.X > rightX) {
                    upper_mm.X = rightX;
                    upper_mm.Y = slope * rightX + intercept;
                } else if (upper_mm.X < leftX) {
                    upper_mm.X = leftX;
                    upper_mm.Y = slope * leftX + intercept;
                }
            } else {
                upper_mm.X = 0.0;
                upper_mm.Y = 0.0;
                lower_mm.X = 0.0;
                lower_mm.Y = 0.0;
            }
            return;
        }

        private double Distance(DPoint lower_mm, DPoint upper_mm) {
            // Straight-line distance in mm between the two end points.
            return (Math.Sqrt(Math.Pow((upper_mm.Y - lower_mm.Y), 2) + Math.Pow((upper_mm.X - lower_mm.X), 2)));
        }

        private int XtoCol(double offsetX) {
            // Column 0 sits half the frame width left of mXOffCenter, and XtoCol is the inverse of
            // ColtoX rounded to the nearest index. For 640 columns of 0.01 mm centred at 0, x = 0
            // gives round(319.5) = 320 under the default round-half-to-even.
            return ((int)System.Math.Round(((((mWidth - 1) * mPixelWidth * 0.5) + (offsetX - mXOffCenter)) / mPixelWidth)));
        }

        private int YtoRow(double offsetY) {
            // The sign is reversed relative to XtoCol: larger Y gives a smaller row, so row 0 is
            // the top of the image.
            return ((int)System.Math.Round(((((mHeight - 1) * mPixelHeight * 0.5) - offsetY + mYOffCenter) / mPixelHeight)));
        }

        private double ColtoX(int i) {
            // Maps a column to the x of its pixel centre. For 640 columns of 0.01 mm centred at 0,
            // column 0 is at -3.195 mm.
            return (((i - (mWidth - 1) * 0.5) * mPixelWidth + mXOffCenter));
        }

        private double RowtoY(int j) {
            // Maps a row to the y of its pixel centre, with row 0 the highest. For 480 rows of
            // 0.01 mm centred at 0, row 0 is at +2.395 mm.
            return ((mYOffCenter - ((j - (mHeight - 1) * 0.5) * mPixelHeight)));
        }

        /// <summary>
        /// Event triggered when there is an error in background subtraction.
        /// </summary>
        public event System.EventHandler SubtractBackgroundError { [MethodImpl(MethodImplOptions.Synchronized)] add { mSubtractBackgroundError = (System.EventHandler)Delegate.Combine(mSubtractBackgroundError, value); } [MethodImpl(MethodImplOptions.Synchronized)] remove { mSubtractBackgroundError = (System.EventHandler)Delegate.Remove(mSubtractBackgroundError, value); } }
        /// <summary>
        /// Both the accessors and the raise method are marked Synchronized, so they lock the
        /// instance. This serializes adding, removing and invoking the handlers on one frame.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        protected void raise_SubtractBackgroundError(object i1, EventArgs i2) { if (mSubtractBackgroundError != null) mSubtractBackgroundError.Invoke(i1, i2); }
    }

}
