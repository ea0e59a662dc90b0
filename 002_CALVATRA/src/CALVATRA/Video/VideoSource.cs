/*
 * Holds the settings and frame state of a camera: sensor geometry, pixel scale, magnification, bit
 * depth, trigger flags and averaging choices, with read-only accessors for the fixed values. The
 * restoring constructor and GetObjectData read and write the same named entries, placeholders
 * included, so a recorded file brings back the settings, the raw frame list and the background
 * frame. Setting AveragingMethod to Averaging creates a wake-up event and starts one background
 * thread, which TriggerTheAveragingCycle then pulses. CurrentReadFrame prefers the block-averaged
 * frame over the raw one. CalculateSNR must run before TriggerSNRCycle does anything, since it
 * allocates the noise buffer and raises the flag that gates DoSNR.
 */
namespace CALVATRA.Video
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Runtime.Serialization;
    using System.Threading;
    using System.Windows.Forms;
    
    [Serializable]
    public partial class VideoSource : ISerializable
    {
        protected string mDescription;
        protected CameraModel mModel;
        protected uint mSerialNumber;
        protected int mWidth;
        protected int mHeight;
        protected double mPixelWidth;
        protected double mPixelHeight;
        protected double mXMagnification;
        protected double mYMagnification;
        protected int mBytesPerPixel;
        protected int mNumberOfGreyLevels;
        /// <summary>
        /// Bit depth stored with its sign: a negative value marks padded bits, so NumberOfBits
        /// returns the magnitude and PaddedBits tests the sign.
        /// </summary>
        protected int mNumberOfBits;
        protected double mFrameRate;
        protected double mZeroLevel;
        /// <summary>
        /// Rescaled by the ratio of new to old magnification whenever XMagnification or
        /// YMagnification changes, so one value tracks both axes.
        /// </summary>
        protected double mEnergyDensityMultiplier;
        protected ColorTable.ColorTable mColorTable;
        protected bool mSingleShot;
        protected bool mPhotodiodeBias;
        protected bool mExternalTrigger;
        protected bool mPreTrigger;
        protected bool mTriggerOutput;
        protected bool mRisingEdge;
        protected int mTriggerDelay;
        protected int mStrobeDelay;
        protected SortedList mVideoFormatList;
        protected int mSelectedFormatIndex;
        protected SingleVideoFrame mCurrentRawVideoFrame;
        /// <summary>
        /// Raw frame list, written to and restored from recorded files as a whole.
        /// </summary>
        protected SortedList mRawFrame;
        /// <summary>
        /// Not saved in files; the restoring constructor always sets it to zero.
        /// </summary>
        protected int mRingBufferSize;
        protected BackgroundFrame mBackgroundFrame;
        protected bool mBackgroundSubtractionEnabled;
        /// <summary>
        /// Thread, entry point and event are created by the AveragingMethod setter the first time
        /// Averaging is chosen; until then they are null.
        /// </summary>
        protected Thread mAveragingThread;
        protected ThreadStart mAveragingStart;
        protected AutoResetEvent mAveragingReset;
        protected SortedList mAverageFrame;
        /// <summary>
        /// Returned by CurrentReadFrame in preference to the raw frame while Averaging is selected
        /// and this is non-null.
        /// </summary>
        protected BlockAverageVideoFrame mCurrentBlockAverageVideoFrame;
        protected AveragingMethods mAveragingMethod;
        protected int mNumberOfFramesToAverage;
        /// <summary>
        /// Set when the averaging thread starts; BlockAverageCycle ends once it is cleared.
        /// </summary>
        protected bool mContinueAveraging;
        /// <summary>
        /// Noise samples indexed [frame, row, column], allocated by CalculateSNR with mSNRnFrames
        /// frames of mSNRHeight by mSNRWidth values.
        /// </summary>
        protected int[,,] mNoiseData;
        protected int mNoiseFrameIndex;
        /// <summary>
        /// Raised by CalculateSNR; TriggerSNRCycle calls DoSNR only while it is set.
        /// </summary>
        protected bool mSNRFlag;
        protected int mSNRnFrames;
        protected int mSNRWidth;
        protected int mSNRHeight;
        
        /// <summary>
        /// Restoring constructor used by the serializer. It requests each key in the order
        /// GetObjectData writes them, and SerializationInfo throws when a key is absent, so the two
        /// lists must change together. Placeholder and unused entries are read only to be
        /// discarded.
        /// </summary>
        protected VideoSource(SerializationInfo info, StreamingContext context)
        {
            // The event backing fields are NonSerialized, so a restored instance starts with no
            // subscribers.
            this.ImageReady = null;
            this.SNRCount = null;
            this.HereIsSNR = null;
            this.HereIsFixedPatternNoise = null;
            info.GetInt32("Reserved00");
            info.GetInt32("Reserved01");
            info.GetInt32("Reserved02");
            info.GetInt32("Reserved03");
            info.GetValue("Reserved04", typeof(object));
            info.GetValue("Reserved05", typeof(object));
            info.GetValue("Reserved06", typeof(object));
            info.GetValue("Reserved07", typeof(object));
            this.mDescription = info.GetString("Description");
            info.GetValue("CameraString", typeof(object));
            // The model is read back as an unsigned integer and cast to CameraModel, matching the
            // int cast GetObjectData writes.
            this.mModel = (CameraModel) info.GetUInt32("CameraModel");
            this.mSerialNumber = info.GetUInt32("SerialNumber");
            this.mWidth = info.GetInt32("Width");
            this.mHeight = info.GetInt32("Height");
            this.mPixelWidth = info.GetDouble("PixelWidth");
            this.mPixelHeight = info.GetDouble("PixelHeight");
            this.mXMagnification = info.GetDouble("XMagnification");
            this.mYMagnification = info.GetDouble("YMagnification");
            this.mBytesPerPixel = info.GetInt32("BytesPerRawPixel");
            this.mNumberOfGreyLevels = info.GetInt32("NumberOfGreyLevels");
            this.mNumberOfBits = info.GetInt32("NumberOfBits");
            this.mFrameRate = info.GetDouble("FrameRate");
            this.mZeroLevel = info.GetDouble("ZeroLevel");
            this.mEnergyDensityMultiplier = info.GetDouble("EnergyDensityMultiplier");
            info.GetInt32("EnergyForPower");
            info.GetInt32("GammaCorrection");
            this.mAveragingMethod = (AveragingMethods) info.GetInt32("AveragingMethod");
            this.mNumberOfFramesToAverage = info.GetInt32("NumberOfFramesToAverage");
            this.mBackgroundSubtractionEnabled = info.GetBoolean("SubtractReference");
            info.GetInt32("Wavelength");
            // Video format and trigger settings are read only when Globals.OORFileVerNum is above
            // zero; otherwise these fields keep their defaults: a null list, false flags and index
            // 0.
            if (Globals.OORFileVerNum > 0)
            {
                this.mVideoFormatList = (SortedList) info.GetValue("VideoFormat", typeof(SortedList));
                this.mSingleShot = info.GetInt32("SingleShot") != 0;
                this.mPhotodiodeBias = info.GetInt32("PhotodiodeBias") != 0;
                this.mExternalTrigger = info.GetInt32("ExternalTrigger") != 0;
                this.mPreTrigger = info.GetInt32("PreTrigger") != 0;
                this.mTriggerOutput = info.GetInt32("TriggerOutput") != 0;
                this.mRisingEdge = info.GetInt32("RisingEdge") != 0;
                this.mSelectedFormatIndex = info.GetInt32("SelectedFormatIndex");
            }
            info.GetInt32("Reserved15");
            this.mRawFrame = (SortedList) info.GetValue("RawFrame", typeof(SortedList));
            this.mBackgroundFrame = (BackgroundFrame) info.GetValue("ReferenceFrame", typeof(BackgroundFrame));
            info.GetValue("BadPixel", typeof(object));
            info.GetValue("RegionOfInterest", typeof(object));
            info.GetValue("Reserved16", typeof(object));
            info.GetValue("Reserved17", typeof(object));
            info.GetValue("Reserved18", typeof(object));
            info.GetValue("Reserved19", typeof(object));
            info.GetValue("Reserved20", typeof(object));
            info.GetValue("Reserved21", typeof(object));
            info.GetValue("Reserved22", typeof(object));
            info.GetValue("Reserved23", typeof(object));
            info.GetInt32("Reserved24");
            info.GetInt32("Reserved25");
            info.GetInt32("Reserved26");
            info.GetInt32("Reserved27");
            info.GetInt32("Reserved28");
            info.GetInt32("Reserved29");
            info.GetInt32("Reserved30");
            info.GetInt32("Reserved31");
            // Buffer size and colour table are not stored in files, so they are set here;
            // GetColorBar needs the table to be non-null.
            this.mRingBufferSize = 0;
            this.mColorTable = new ColorTable.ColorTable();
        }
        
        /// <summary>
        /// Numeric settings stay at zero here; only the description and colour table get values.
        /// </summary>
        public VideoSource()
        {
            this.ImageReady = null;
            this.SNRCount = null;
            this.HereIsSNR = null;
            this.HereIsFixedPatternNoise = null;
            this.mDescription = string.Empty;
            this.mColorTable = new ColorTable.ColorTable();
        }
        
        /// <summary>
        /// NonSerialized on the backing field keeps subscribed handlers out of saved files.
        /// </summary>
        [field: NonSerialized()]
        public event EventHandler ImageReady;
        
        [field: NonSerialized()]
        public event IntegerEventHandler SNRCount;
        
        [field: NonSerialized()]
        public event DoubleEventHandler HereIsSNR;
        
        [field: NonSerialized()]
        public event DoubleEventHandler HereIsFixedPatternNoise;
        
        public int OORFileVerionNum
        {
            get
            {
                return 2;
            }
        }
        
        public CameraModel Model
        {
            get
            {
                return this.mModel;
            }
        }
        
        public uint SerialNumber
        {
            get
            {
                return this.mSerialNumber;
            }
        }
        
        public int Width
        {
            get
            {
                return this.mWidth;
            }
        }
        
        public int Height
        {
            get
            {
                return this.mHeight;
            }
        }
        
        public double PixelWidth
        {
            get
            {
                return this.mPixelWidth;
            }
        }
        
        public double PixelHeight
        {
            get
            {
                return this.mPixelHeight;
            }
        }
        
        public double XMagnification
        {
            get
            {
                return this.mXMagnification;
            }
            set
            {
                // Only a real change rescales, so assigning the current value again leaves pixel
                // size and multiplier untouched.
                if (value != this.mXMagnification)
                {
                    // Pixel width is divided and the energy multiplier multiplied by the ratio new
                    // over old. Example: pixel width 10 at magnification 1, set to 2, gives ratio
                    // 2, pixel width 5 and a doubled multiplier.
                    this.mPixelWidth = this.mPixelWidth / (value / this.mXMagnification);
                    this.mEnergyDensityMultiplier = value / this.mXMagnification * this.mEnergyDensityMultiplier;
                    this.mXMagnification = value;
                }
            }
        }
        
        public double YMagnification
        {
            get
            {
                return this.mYMagnification;
            }
            set
            {
                if (value != this.mYMagnification)
                {
                    // Same rescaling as XMagnification but on the vertical axis; changing both
                    // axes by 2 multiplies the shared energy multiplier by 4.
                    this.mPixelHeight = this.mPixelHeight / (value / this.mYMagnification);
                    this.mEnergyDensityMultiplier = value / this.mYMagnification * this.mEnergyDensityMultiplier;
                    this.mYMagnification = value;
                }
            }
        }
        
        public int BytesPerPixel
        {
            get
            {
                return this.mBytesPerPixel;
            }
        }
        
        public int NumberOfGreyLevels
        {
            get
            {
                return this.mNumberOfGreyLevels;
            }
        }
        
        public int NumberOfBits
        {
            get
            {
                // Example: a stored value of -12 gives 12 here and true from PaddedBits.
                return Math.Abs(this.mNumberOfBits);
            }
        }
        
        public bool PaddedBits
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return (this.mNumberOfBits < 0);
            }
        }
        
        public double FrameRate
        {
            get
            {
                return this.mFrameRate;
            }
        }
        
        public double ZeroLevel
        {
            get
            {
                return this.mZeroLevel;
            }
        }
        
        public double EnergyDensityMultiplier
        {
            get
            {
                return this.mEnergyDensityMultiplier;
            }
            set
            {
                this.mEnergyDensityMultiplier = value;
            }
        }
        
        /// <summary>
        /// Builds a vertical colour scale bar by filling each row with one colour-table entry, with
        /// the highest index at the top and index 0 at the bottom.
        /// </summary>
        public Bitmap GetColorBar(int width, int height)
        {
            unsafe
            {
                // Four bytes per pixel for 32-bit RGB, so the buffer holds width*height*4 bytes,
                // written row by row with no gaps.
                IntPtr scan0 = Marshal.AllocHGlobal(width * height << 2);
                uint* pixel = (uint*) scan0.ToPointer();
                uint[] table = this.mColorTable.Table;
                for (int row = 0; row < height; row++)
                {
                    // Maps the row to a table index, counting from the bottom. Example: table size
                    // 256 and height 100 give entry 256*99/100 = 253 for row 0 and entry 0 for row
                    // 99.
                    uint color = table[this.mColorTable.Size * (height - 1 - row) / height];
                    for (int column = 0; column < width; column++)
                    {
                        *pixel = color;
                        pixel++;
                    }
                }
                // Bitmap uses the unmanaged buffer directly with stride width*4 and does not copy
                // it, so a copy is returned and the buffer is freed afterwards.
                Bitmap buffered = new Bitmap(width, height, width << 2, PixelFormat.Format32bppRgb, scan0);
                Bitmap bar = new Bitmap(buffered);
                buffered.Dispose();
                Marshal.FreeHGlobal(scan0);
                return bar;
            }
        }
        
        /// <summary>
        /// Writes every entry under the key the restoring constructor asks for; placeholders are
        /// written as zero or null so the set of keys stays fixed.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            string mCameraString = "";
            info.AddValue("Reserved00", 0);
            info.AddValue("Reserved01", 0);
            info.AddValue("Reserved02", 0);
            info.AddValue("Reserved03", 0);
            info.AddValue("Reserved04", null, typeof(object));
            info.AddValue("Reserved05", null, typeof(object));
            info.AddValue("Reserved06", null, typeof(object));
            info.AddValue("Reserved07", null, typeof(object));
            info.AddValue("Description", this.mDescription);
            // The camera string is always written empty.
            info.AddValue("CameraString", mCameraString);
            info.AddValue("CameraModel", ((int) this.mModel));
            info.AddValue("SerialNumber", this.mSerialNumber);
            info.AddValue("Width", this.mWidth);
            info.AddValue("Height", this.mHeight);
            info.AddValue("PixelWidth", this.mPixelWidth);
            info.AddValue("PixelHeight", this.mPixelHeight);
            info.AddValue("XMagnification", this.mXMagnification);
            info.AddValue("YMagnification", this.mYMagnification);
            info.AddValue("BytesPerRawPixel", this.mBytesPerPixel);
            info.AddValue("NumberOfGreyLevels", this.mNumberOfGreyLevels);
            info.AddValue("NumberOfBits", this.mNumberOfBits);
            // The format list is always written, while the restoring constructor reads it only
            // when Globals.OORFileVerNum is positive.
            info.AddValue("VideoFormat", this.mVideoFormatList, typeof(SortedList));
            info.AddValue("FrameRate", this.mFrameRate);
            info.AddValue("ZeroLevel", this.mZeroLevel);
            info.AddValue("EnergyDensityMultiplier", this.mEnergyDensityMultiplier);
            info.AddValue("EnergyForPower", false);
            info.AddValue("GammaCorrection", 0);
            info.AddValue("AveragingMethod", ((int) this.mAveragingMethod));
            info.AddValue("NumberOfFramesToAverage", this.mNumberOfFramesToAverage);
            info.AddValue("SubtractReference", this.mBackgroundSubtractionEnabled);
            info.AddValue("Wavelength", 0);
            // Trigger flags are written as bools and read back with GetInt32, so each one comes
            // back as nonzero or zero.
            info.AddValue("SingleShot", this.mSingleShot);
            info.AddValue("PhotodiodeBias", this.mPhotodiodeBias);
            info.AddValue("ExternalTrigger", this.mExternalTrigger);
            info.AddValue("PreTrigger", this.mPreTrigger);
            info.AddValue("TriggerOutput", this.mTriggerOutput);
            info.AddValue("RisingEdge", this.mRisingEdge);
            info.AddValue("SelectedFormatIndex", this.mSelectedFormatIndex);
            info.AddValue("Reserved15", 0);
            info.AddValue("RawFrame", this.mRawFrame);
            info.AddValue("ReferenceFrame", this.mBackgroundFrame);
            info.AddValue("BadPixel", null, typeof(object));
            info.AddValue("RegionOfInterest", null, typeof(object));
            info.AddValue("Reserved16", null, typeof(object));
            info.AddValue("Reserved17", null, typeof(object));
            info.AddValue("Reserved18", null, typeof(object));
            info.AddValue("Reserved19", null, typeof(object));
            info.AddValue("Reserved20", null, typeof(object));
            info.AddValue("Reserved21", null, typeof(object));
            info.AddValue("Reserved22", null, typeof(object));
            info.AddValue("Reserved23", null, typeof(object));
            info.AddValue("Reserved24", 0);
            info.AddValue("Reserved25", 0);
            info.AddValue("Reserved26", 0);
            info.AddValue("Reserved27", 0);
            info.AddValue("Reserved28", 0);
            info.AddValue("Reserved29", 0);
            info.AddValue("Reserved30", 0);
            info.AddValue("Reserved31", 0);
        }
        
        public bool SingleShot
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mSingleShot;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this.mSingleShot = value;
            }
        }
        
        public virtual bool PhotodiodeBias
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mPhotodiodeBias;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
            }
        }
        
        public virtual bool ExternalTrigger
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mExternalTrigger;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
            }
        }
        
        public virtual bool PreTrigger
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mPreTrigger;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
            }
        }
        
        public virtual bool TriggerOutput
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mTriggerOutput;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
            }
        }
        
        public virtual bool RisingEdge
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mRisingEdge;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
            }
        }
        
        /// <summary>
        /// Write-only. GetObjectData does not write this value, so it is not kept when a file is
        /// saved and restored; the same holds for StrobeDelay.
        /// </summary>
        public virtual int TriggerDelay
        {
            set
            {
                this.mTriggerDelay = value;
            }
        }
        
        public virtual int StrobeDelay
        {
            set
            {
                this.mStrobeDelay = value;
            }
        }
        
        public virtual SortedList VideoFormatList
        {
            get
            {
                return this.mVideoFormatList;
            }
        }
        
        public int SelectedFormatIndex
        {
            get
            {
                return this.mSelectedFormatIndex;
            }
            set
            {
                this.mSelectedFormatIndex = value;
            }
        }
        
        /// <summary>
        /// Returns the block-averaged frame when Averaging is selected and one exists, else the raw
        /// frame, else null. The current background-subtraction switch is copied onto the returned
        /// frame on every read, so toggling BackgroundSubtractionEnableState takes effect at the
        /// next read.
        /// </summary>
        public virtual VideoFrame CurrentReadFrame
        {
            get
            {
                bool flag = this.mAveragingMethod == AveragingMethods.Averaging;
                if ((flag & (this.mCurrentBlockAverageVideoFrame != null)))
                {
                    this.mCurrentBlockAverageVideoFrame.SubtractBackground = this.mBackgroundSubtractionEnabled;
                    return this.mCurrentBlockAverageVideoFrame;
                }
                if (this.mCurrentRawVideoFrame != null)
                {
                    this.mCurrentRawVideoFrame.SubtractBackground = this.mBackgroundSubtractionEnabled;
                    return this.mCurrentRawVideoFrame;
                }
                return null;
            }
        }
        
        public virtual SingleVideoFrame CurrentRawVideoFrame
        {
            get
            {
                return this.mCurrentRawVideoFrame;
            }
            set
            {
                this.mCurrentRawVideoFrame = value;
            }
        }
        
        public SortedList RawFrame
        {
            get
            {
                return this.mRawFrame;
            }
            set
            {
                this.mRawFrame = value;
            }
        }
        
        public int VideoFrameBufferSize
        {
            get
            {
                return this.mRingBufferSize;
            }
            set
            {
                this.mRingBufferSize = value;
            }
        }
        
        public bool BackgroundSubtractionEnableState
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                return this.mBackgroundSubtractionEnabled;
            }
            [param: MarshalAs(UnmanagedType.U1)]
            set
            {
                this.mBackgroundSubtractionEnabled = value;
            }
        }
        
        /// <summary>
        /// True only when a background frame exists and its width and height both equal the
        /// sensor's; a stored frame with other dimensions counts as unavailable.
        /// </summary>
        public bool ValidBackgroundFrameAvailable
        {
            [return: MarshalAs(UnmanagedType.U1)]
            get
            {
                if (this.mBackgroundFrame == null)
                {
                    return false;
                }
                else if ((this.mBackgroundFrame.Width == this.mWidth) & (this.mBackgroundFrame.Height == this.mHeight))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }
        
        protected virtual void DisableSubtractBackground(object sender, EventArgs e)
        {
        }
        
        public AveragingMethods AveragingMethod
        {
            get
            {
                return this.mAveragingMethod;
            }
            // Choosing Averaging creates the average list, event and entry point once, and starts
            // a new thread only when none is alive, so repeated sets never run two averaging
            // threads. Any other method pulses the event instead, if it exists.
            set
            {
                this.mAveragingMethod = value;
                if (value == AveragingMethods.Averaging)
                {
                    if (this.mAverageFrame == null)
                    {
                        this.mAverageFrame = new SortedList();
                    }
                    if (this.mAveragingReset == null)
                    {
                        this.mAveragingReset = new AutoResetEvent(false);
                    }
                    if (this.mAveragingStart == null)
                    {
                        this.mAveragingStart = new ThreadStart(this.BlockAverageCycle);
                    }
                    if ((this.mAveragingThread == null) || !this.mAveragingThread.IsAlive)
                    {
                        this.mAveragingThread = new Thread(this.mAveragingStart);
                        this.mAveragingThread.Name = "calvatraFrameAveraging";
                        // A background thread does not keep the process running when the
                        // application exits.
                        this.mAveragingThread.IsBackground = true;
                        this.mAveragingThread.Priority = ThreadPriority.BelowNormal;
                        this.mContinueAveraging = true;
                        if (Globals.LogErrors && Globals.LogThreadInfo)
                        {
                            Globals.LogEventToErrorLog("Next line starts thread \"calvatraFrameAveraging\"", this, "set_AveragingMethod");
                        }
                        this.mAveragingThread.Start();
                        if (Globals.LogErrors && Globals.LogThreadInfo)
                        {
                            Globals.LogEventToErrorLog("Previous line started thread \"calvatraFrameAveraging\"", this, "set_AveragingMethod");
                        }
                    }
                }
                else if (this.mAveragingReset != null)
                {
                    // Set releases one waiting thread, Sleep(0) yields so that thread can run, and
                    // Reset clears the signal if no thread took it.
                    this.mAveragingReset.Set();
                    Thread.Sleep(0);
                    this.mAveragingReset.Reset();
                }
            }
        }
        
        public int NumberOfFramesToAverage
        {
            get
            {
                return this.mNumberOfFramesToAverage;
            }
            set
            {
                this.mNumberOfFramesToAverage = value;
            }
        }
        
        /// <summary>
        /// Requires AveragingMethod to have been set to Averaging at least once, because
        /// mAveragingReset is created there; before that it is null and this call throws
        /// NullReferenceException.
        /// </summary>
        public void TriggerTheAveragingCycle()
        {
            this.mAveragingReset.Set();
            Thread.Sleep(0);
            this.mAveragingReset.Reset();
        }
        
        /// <summary>
        /// Prepares a noise capture of 100 frames on a reduced grid: each sensor dimension is
        /// divided by 20 with truncation, then doubled. Example: 1280 by 1024 gives 128 by 102.
        /// </summary>
        public void CalculateSNR()
        {
            this.mSNRnFrames = 100;
            this.mSNRWidth = ((this.mWidth / 20) * 2);
            this.mSNRHeight = ((this.mHeight / 20) * 2);
            int[,,] noiseData = new int[this.mSNRnFrames, this.mSNRHeight, this.mSNRWidth];
            noiseData.Initialize();
            this.mNoiseData = noiseData;
            // The index and flag are reset last, so the next TriggerSNRCycle starts filling from
            // frame 0.
            this.mNoiseFrameIndex = 0;
            this.mSNRFlag = true;
        }
        
        /// <summary>
        /// Does nothing until CalculateSNR has raised the flag.
        /// </summary>
        public void TriggerSNRCycle()
        {
            if (this.mSNRFlag)
            {
                this.DoSNR();
            }
        }
        
        /// <summary>
        /// Body of the averaging thread. Each wake-up by TriggerTheAveragingCycle adds the current
        /// raw frame to the block being gathered. Once NumberOfFramesToAverage frames are in, the
        /// block becomes the frame CurrentReadFrame returns, a new block starts and ImageReady is
        /// raised. The thread ends when a wake-up finds Averaging no longer selected or
        /// mContinueAveraging cleared.
        /// </summary>
        protected void BlockAverageCycle()
        {
            BlockAverageVideoFrame block = null;
            SingleVideoFrame frame;

            if (Globals.LogErrors && Globals.LogThreadInfo)
            {
                Globals.LogEventToErrorLog("ThreadIsStarting", this, "BlockAverageCycle");
            }
            while (true)
            {
                this.mAveragingReset.WaitOne();
                if (!this.mContinueAveraging || (this.mAveragingMethod != AveragingMethods.Averaging))
                {
                    break;
                }
                frame = this.mCurrentRawVideoFrame;
                if (frame == null)
                {
                    continue;
                }
                try
                {
                    frame.Lock.AcquireReaderLock(1000);
                    try
                    {
                        // A new frame size starts a new block, so sums of different sizes never
                        // mix.
                        if ((block == null) || (block.Width != frame.Width) || (block.Height != frame.Height))
                        {
                            block = new BlockAverageVideoFrame();
                            block.Width = frame.Width;
                            block.Height = frame.Height;
                            block.ZeroTheAccumulator();
                        }
                        block.GatherFrame(frame);
                    }
                    finally
                    {
                        frame.Lock.ReleaseReaderLock();
                    }
                    if (block.FrameCount >= Math.Max(this.mNumberOfFramesToAverage, 1))
                    {
                        // Only the latest finished block is kept in the average list.
                        lock (this.mAverageFrame.SyncRoot)
                        {
                            this.mAverageFrame.Clear();
                            this.mAverageFrame.Add(block.SerialNumber, block);
                        }
                        this.mCurrentBlockAverageVideoFrame = block;
                        block = null;
                        this.raise_ImageReady(this, EventArgs.Empty);
                    }
                }
                catch (Exception e)
                {
                    if (Globals.LogErrors && Globals.LogExceptions)
                    {
                        Globals.LogExceptionToErrorLog(e, this, "BlockAverageCycle");
                    }
                }
            }
            if (Globals.LogErrors && Globals.LogThreadInfo)
            {
                Globals.LogEventToErrorLog("ThreadIsExiting", this, "BlockAverageCycle");
            }
        }

        /// <summary>
        /// Stores the centre patch of the current raw frame, mSNRHeight rows by mSNRWidth columns,
        /// as the next noise sample and reports the count through SNRCount. The last of mSNRnFrames
        /// samples clears mSNRFlag and reports two figures. HereIsSNR gets the temporal SNR: the
        /// mean signal above the zero level divided by the rms of each pixel's deviation from its
        /// own mean. HereIsFixedPatternNoise then gets the standard deviation of the per-pixel
        /// means, in percent of that mean signal.
        /// </summary>
        protected void DoSNR()
        {
            VideoFrame frame = this.mCurrentRawVideoFrame;
            short[,] pixel;
            double zeroLevel;
            int top, left, i, j, n;

            if (frame == null)
            {
                return;
            }
            try
            {
                frame.Lock.AcquireReaderLock(1000);
                try
                {
                    pixel = frame.Pixel;
                    zeroLevel = frame.ZeroLevel;
                    top = (pixel.GetLength(0) - this.mSNRHeight) / 2;
                    left = (pixel.GetLength(1) - this.mSNRWidth) / 2;
                    for (i = 0; i < this.mSNRHeight; i++)
                    {
                        for (j = 0; j < this.mSNRWidth; j++)
                        {
                            this.mNoiseData[this.mNoiseFrameIndex, i, j] = pixel[top + i, left + j];
                        }
                    }
                }
                finally
                {
                    frame.Lock.ReleaseReaderLock();
                }
                this.mNoiseFrameIndex++;
                this.raise_SNRCount(this, new IntegerEventArgs(this.mNoiseFrameIndex));
                if (this.mNoiseFrameIndex >= this.mSNRnFrames)
                {
                    double sum, sumSquares, mean, meanOfMeans = 0.0, temporalVariance = 0.0, spatialVariance = 0.0;
                    int count = this.mSNRHeight * this.mSNRWidth;
                    double[,] means = new double[this.mSNRHeight, this.mSNRWidth];

                    this.mSNRFlag = false;
                    for (i = 0; i < this.mSNRHeight; i++)
                    {
                        for (j = 0; j < this.mSNRWidth; j++)
                        {
                            sum = 0.0;
                            sumSquares = 0.0;
                            for (n = 0; n < this.mSNRnFrames; n++)
                            {
                                sum += this.mNoiseData[n, i, j];
                                sumSquares += (double) this.mNoiseData[n, i, j] * this.mNoiseData[n, i, j];
                            }
                            mean = sum / this.mSNRnFrames;
                            means[i, j] = mean;
                            meanOfMeans += mean / count;
                            temporalVariance += (sumSquares - sum * mean) / (this.mSNRnFrames - 1) / count;
                        }
                    }
                    foreach (double m in means)
                    {
                        spatialVariance += (m - meanOfMeans) * (m - meanOfMeans) / (count - 1);
                    }
                    double signal = meanOfMeans - zeroLevel;
                    this.raise_HereIsSNR(this, new DoubleEventArgs(signal / Math.Sqrt(temporalVariance)));
                    this.raise_HereIsFixedPatternNoise(this, new DoubleEventArgs(100.0 * Math.Sqrt(spatialVariance) / signal));
                }
            }
            catch (Exception e)
            {
                if (Globals.LogErrors && Globals.LogExceptions)
                {
                    Globals.LogExceptionToErrorLog(e, this, "DoSNR");
                }
            }
        }

        /// <summary>
        /// Releases the frame collections before a source closes: each raw frame's unmanaged
        /// pixels are freed under its writer lock, both lists are emptied and the current frames
        /// are dropped, so CurrentReadFrame returns null afterwards.
        /// </summary>
        public void DeleteVideoFrameCollections()
        {
            this.mCurrentRawVideoFrame = null;
            this.mCurrentBlockAverageVideoFrame = null;
            if (this.mRawFrame != null)
            {
                foreach (object frame in this.mRawFrame.Values)
                {
                    SingleVideoFrame raw = frame as SingleVideoFrame;
                    if (raw == null)
                    {
                        continue;
                    }
                    try
                    {
                        raw.Lock.AcquireWriterLock(1000);
                        raw.DeleteUnmanagedHeap();
                        raw.Lock.ReleaseWriterLock();
                    }
                    catch (ApplicationException e)
                    {
                        if (Globals.LogErrors && Globals.LogExceptions)
                        {
                            Globals.LogExceptionToErrorLog(e, this, "DeleteVideoFrameCollections");
                        }
                    }
                }
                this.mRawFrame.Clear();
            }
            if (this.mAverageFrame != null)
            {
                lock (this.mAverageFrame.SyncRoot)
                {
                    this.mAverageFrame.Clear();
                }
            }
        }

        /// <summary>
        /// Synchronized locks this instance for the whole call, so the four raise methods exclude
        /// one another and handlers run on the caller's thread while holding that lock.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        protected void raise_ImageReady(object i1, EventArgs i2)
        {
            if (this.ImageReady != null)
            {
                this.ImageReady(i1, i2);
            }
        }
        
        [MethodImpl(MethodImplOptions.Synchronized)]
        protected void raise_SNRCount(object i1, IntegerEventArgs i2)
        {
            if (this.SNRCount != null)
            {
                this.SNRCount(i1, i2);
            }
        }
        
        [MethodImpl(MethodImplOptions.Synchronized)]
        protected void raise_HereIsSNR(object i1, DoubleEventArgs i2)
        {
            if (this.HereIsSNR != null)
            {
                this.HereIsSNR(i1, i2);
            }
        }
        
        [MethodImpl(MethodImplOptions.Synchronized)]
        protected void raise_HereIsFixedPatternNoise(object i1, DoubleEventArgs i2)
        {
            if (this.HereIsFixedPatternNoise != null)
            {
                this.HereIsFixedPatternNoise(i1, i2);
            }
        }
        
        /// <summary>
        /// Only suppresses finalization; it releases no resources itself.
        /// </summary>
        public void __dtor()
        {
            GC.SuppressFinalize(this);
        }
    }
}
