/*
 * Holds serializable records for points, surfaces and fit results, a lock-guarded data slot, a
 * bitmap wrapper, and an abstract video frame with a background-frame subclass. Frame keeps
 * calibration, timestamp, exposure and a list of camera settings indexed by CameraProperty, and
 * writes and reads them through ISerializable under fixed key names. BackgroundFrame lets the base
 * handle those keys and adds its own around a 2-D short pixel array. Writer and reader must use
 * identical key names, because SerializationInfo throws when a requested name is absent; only
 * ShutterTime and Gain are read with a fallback.
 */
using System;
using System.ComponentModel;
using Microsoft.VisualC;
using System.Runtime.Serialization;
using System.Reflection.Emit;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Collections;
using System.Text;
using System.Resources;
using System.Threading;
namespace CALVATRA.Video
{
    #region DPoint Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class DPoint
    {
        public double X;
        public double Y;
    }
    #endregion

    [Serializable]
    [MiscellaneousBits(1)]
    public class IPoint
    {
        public int I;
        public int J;
    }

    #region Surface3D Class
    /// <summary>
    /// Plain holder for separate coordinate arrays and a 2-D value array; nothing here ties their
    /// lengths together.
    /// </summary>
    [Serializable]
    [MiscellaneousBits(1)]
    public class Surface3D
    {
        public double[] X;
        public double[] Y;
        public double[,] Z;
    }
    #endregion

    #region TwoDTopHatResults Class
    /// <summary>
    /// Public fields with no validation, every value starting at zero; the Gaussian result classes
    /// below follow the same pattern, except that dExpProfile starts null.
    /// </summary>
    [Serializable]
    [MiscellaneousBits(1)]
    public class TwoDTopHatResults
    {
        public double Width;
        public double Height;
        public double Mean;
        public double StdDev;
        public double Min;
        public double Max;
        public double TopHatFactor;
        public double EffectiveArea;
    }
    #endregion 

    #region TwoDGaussianResults Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class TwoDGaussianResults
    {
        public double PeakHeight;
        public double CenterX;
        public double CenterY;
        public double Width;
        public double Height;
        public double PeakToAverage;
        public double Correlation;
        public double WorstModulation;
    }
    #endregion 

    #region OneDGaussianResults Class
    [Serializable]
    [MiscellaneousBits(1)]
    public class OneDGaussianResults
    {
        public double w;
        public double w2;
        public double FWHM;
        public double Correlation;
        public double PeakHeight;
        public double PeakToAverage;
        public double Modulation;
        public double Centroid;
        public double CursorPos;
        public bool bBaseLineFound;
        public double[,] dExpProfile;
    }
    #endregion 

    #region DataStruct Class
    [MiscellaneousBits(1)]
    public class DataStruct
    {
        /// <summary>
        /// Age starts at 1 and each instance gets its own lock; Data is an untyped object, so
        /// readers must cast it.
        /// </summary>
        public DataStruct()
        {
            Age = 1;
            Lock = new ReaderWriterLock();
        }
        public System.Threading.ReaderWriterLock Lock;
        public int Age;
        public Object Data;  
    }
    #endregion

    #region BitmapStruct Class
    [MiscellaneousBits(1)]
    public partial class BitmapStruct
    {
        /// <summary>
        /// Raw pointer usable only in unsafe code; nothing in this class sets it or relates it to
        /// Bmp.
        /// </summary>
        unsafe public uint* Scan;
        public Bitmap Bmp;

        /// <summary>
        /// GC.SuppressFinalize stops the garbage collector from running the finalizer later. The
        /// class defines no finalizer of its own, so there is no further cleanup to run here.
        /// </summary>
        public void __dtor()
        {
            GC.SuppressFinalize(this);
        }
    }

    #endregion

    /// A frame of video data.
    [Serializable]
    public abstract class Frame : ISerializable
    {
        /// <summary>
        /// Not written by GetObjectData, so the deserializing constructor creates a fresh lock
        /// instead of restoring one from the stream.
        /// </summary>
        public System.Threading.ReaderWriterLock Lock = new System.Threading.ReaderWriterLock();
        /// <summary>
        /// One SettingStruct per CameraProperty value, looked up by casting the enum value to int.
        /// </summary>
        protected ArrayList mSetting;
        protected DateTime mTimeStamp;
        protected double mPixelWidth, mPixelHeight, mXMagnification, mYMagnification, mXOffCenter, mYOffCenter, mEnergyDensityMultiplier;
        protected int mWidth, mHeight, mSerialNumber;
        protected double mShutterTime, mGain;

        #region "Properties"
        /// <summary>
        /// Setters store values as given with no checks; changing Width or Height does not resize
        /// any pixel array.
        /// </summary>
        public int Width
        {
            set
            {
                mWidth = value;
            }
            get
            {
                return mWidth;
            }
        }
        public int Height
        {
            set
            {
                mHeight = value;
            }
            get
            {
                return mHeight;
            }
        }
        public double PixelWidth
        {
            set
            {
                mPixelWidth = value;
            }
            get
            {
                return mPixelWidth;
            }
        }
        public double PixelHeight
        {
            set
            {
                mPixelHeight = value;
            }
            get
            {
                return mPixelHeight;
            }
        }
        public double XMagnification
        {
            set
            {
                mXMagnification = value;
            }
            get
            {
                return mXMagnification;
            }
        }
        public double YMagnification
        {
            set
            {
                mYMagnification = value;
            }
            get
            {
                return mYMagnification;
            }
        }
        public double XOffCenter
        {
            set
            {
                mXOffCenter = value;
            }
            get
            {
                return mXOffCenter;
            }
        }
        public double YOffCenter
        {
            set
            {
                mYOffCenter = value;
            }
            get
            {
                return mYOffCenter;
            }
        }
        public int SerialNumber
        {
            set
            {
                mSerialNumber = value;
            }
            get
            {
                return mSerialNumber;
            }
        }
        public ArrayList Setting
        {
            set
            {
                mSetting = value;
            }
            get
            {
                return mSetting;
            }
        }
        public DateTime TimeStamp
        {
            set
            {
                mTimeStamp = value;
            }
            get
            {
                return mTimeStamp;
            }
        }
        public double EnergyDensityMultiplier
        {
            set
            {
                mEnergyDensityMultiplier = value;
            }
            get
            {
                return mEnergyDensityMultiplier;
            }
        }
        public double ShutterTime
        {
            set
            {
                mShutterTime = value;
            }
            get
            {
                return mShutterTime;
            }
        }
        public double Gain_dB
        {
            set
            {
                mGain = value;
            }
            get
            {
                return mGain;
            }
        }
        #endregion
        #region Constructors
        /// <summary>
        /// Reads every key GetObjectData writes, by the same names, so both methods must change
        /// together. Values under the Reserved, Description, camera and format keys are read only
        /// to be dropped.
        /// </summary>
        protected Frame(SerializationInfo info, StreamingContext context)
        {
            string strDescription;

            info.GetInt32("Reserved00");
            info.GetInt32("Reserved01");
            info.GetInt32("Reserved02");
            info.GetInt32("Reserved03");
            object reserved04 = info.GetValue("Reserved04", typeof(object));
            object reserved05 = info.GetValue("Reserved05", typeof(object));
            object reserved06 = info.GetValue("Reserved06", typeof(object));
            object reserved07 = info.GetValue("Reserved07", typeof(object));
            strDescription = info.GetString("Description");
            object strCameraModel = info.GetValue("CameraString", typeof(object));
            info.GetInt32("CameraSerialNumber");
            mSerialNumber = info.GetInt32("FrameSerialNumber");
            mWidth = info.GetInt32("Width");
            mHeight = info.GetInt32("Height");
            mPixelWidth = info.GetDouble("PixelWidth");
            mPixelHeight = info.GetDouble("PixelHeight");
            mXMagnification = info.GetDouble("XMagnification");
            mYMagnification = info.GetDouble("YMagnification");
            mXOffCenter = info.GetDouble("XOffCenter");
            mYOffCenter = info.GetDouble("YOffCenter");
            object strVideoFormat0 = info.GetValue("VideoFormat", typeof(object));
            DateTime time = info.GetDateTime("TimeStamp");
            mTimeStamp = time;
            mEnergyDensityMultiplier = info.GetDouble("EnergyDensityMultiplier");
            // EnergyForPower is written as a bool and read back as an int; the formatter converter
            // turns false into 0.
            info.GetInt32("EnergyForPower");
            info.GetInt32("GammaCorrection");
            info.GetInt32("Wavelength");
            mSetting = (ArrayList)info.GetValue("Setting", typeof(ArrayList));
            object badpixel = info.GetValue("BadPixel", typeof(object));
            object roi = info.GetValue("RegionOfInterest", typeof(object));
            // Streams that lack ShutterTime or Gain make these reads throw, and the catch sets
            // both to 0; if only Gain is missing, the ShutterTime already read is zeroed too.
            try
            {
                mShutterTime = info.GetDouble("ShutterTime");
                mGain = info.GetDouble("Gain");
            }
            catch(Exception)
            {
                mShutterTime = 0;
                mGain = 0;
            }
            // A zero from either path is replaced by the Physical value of the matching setting,
            // so Setting must reach the Shutter and Gain indices. A stream without
            // ShutterTime whose shutter setting has Physical 2.5 yields ShutterTime 2.5.
            if(mShutterTime == 0)
                mShutterTime = ((SettingStruct)mSetting[(int)CameraProperty.Shutter]).Physical;
            if(mGain == 0)
                mGain = ((SettingStruct)mSetting[(int)CameraProperty.Gain]).Physical;
            info.GetInt32("Reserved10");
            info.GetInt32("Reserved11");
            object reserved12 = info.GetValue("Reserved12", typeof(object));
            object reserved13 = info.GetValue("Reserved13", typeof(object));
            object reserved14 = info.GetValue("Reserved14", typeof(object));
            object reserved15 = info.GetValue("Reserved15", typeof(object));

            Lock = new ReaderWriterLock();
        }
        /// <summary>
        /// Fills Setting with a fresh SettingStruct for each CameraProperty member so the index
        /// lookups find an entry; all other fields start at zero and TimeStamp at DateTime's
        /// default.
        /// </summary>
        public Frame()
        {
            this.mSetting = new ArrayList();
            for (int i = 0; i < Enum.GetValues(typeof(CameraProperty)).Length; i++)
                this.mSetting.Add(new SettingStruct());
            this.Lock = new ReaderWriterLock();
        }
        #endregion
        #region ISerializable Members
        /// <summary>
        /// Writes a fixed key set: Description, CameraString and VideoFormat as empty strings,
        /// camera serial number, gamma and wavelength as 0, EnergyForPower as false, and reserved
        /// slots as 0 or null. Subclasses override this, call the base first and append their own
        /// keys.
        /// </summary>
        public virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            string reserved = "";
            info.AddValue("Reserved00", 0);
            info.AddValue("Reserved01", 0);
            info.AddValue("Reserved02", 0);
            info.AddValue("Reserved03", 0);
            info.AddValue("Reserved04", null, typeof(object));
            info.AddValue("Reserved05", null, typeof(object));
            info.AddValue("Reserved06", null, typeof(object));
            info.AddValue("Reserved07", null, typeof(object));
            info.AddValue("Description", reserved);
            info.AddValue("CameraString", reserved);
            info.AddValue("CameraSerialNumber", 0);
            info.AddValue("FrameSerialNumber", mSerialNumber);
            info.AddValue("Width", mWidth);
            info.AddValue("Height", mHeight);
            info.AddValue("PixelWidth", mPixelWidth);
            info.AddValue("PixelHeight", mPixelHeight);
            info.AddValue("XMagnification", mXMagnification);
            info.AddValue("YMagnification", mYMagnification);
            info.AddValue("XOffCenter", mXOffCenter);
            info.AddValue("YOffCenter", mYOffCenter);
            info.AddValue("VideoFormat", reserved);
            info.AddValue("TimeStamp", mTimeStamp);
            info.AddValue("EnergyDensityMultiplier", mEnergyDensityMultiplier);
            info.AddValue("EnergyForPower", false);
            info.AddValue("GammaCorrection", 0);
            info.AddValue("Wavelength", 0);
            // The ArrayList and its SettingStruct items are serialized as an object graph, which
            // works because SettingStruct is marked Serializable.
            info.AddValue("Setting", mSetting);
            info.AddValue("BadPixel", null, typeof(object));
            info.AddValue("RegionOfInterest", null, typeof(object));
            info.AddValue("ShutterTime", mShutterTime);
            info.AddValue("Gain", mGain);
            info.AddValue("Reserved10", 0);
            info.AddValue("Reserved11", 0);
            info.AddValue("Reserved12", null, typeof(object));
            info.AddValue("Reserved13", null, typeof(object));
            info.AddValue("Reserved14", null, typeof(object));
            info.AddValue("Reserved15", null, typeof(object));
        }

        #endregion
    };


    #region BackgroundFrame Class
    [Serializable]
    public partial class BackgroundFrame : Frame
    {
        #region Variables
        /// <summary>
        /// Indexed [row, column], that is [y, x]; width 640 and height 480 give a short[480, 640]
        /// array.
        /// </summary>
        private short[,] mPixel;
        #endregion
        #region Properties
        internal short[,] Pixel
        {
            set
            {
                mPixel = value;
            }
            get
            {
                return mPixel;
            }
        }
        #endregion
        #region Constructor
        /// <summary>
        /// Private, so only the formatter reaches it by reflection; the base constructor reads the
        /// Frame keys first, then this reads the keys GetObjectData adds after them.
        /// </summary>
        private BackgroundFrame(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            info.GetInt32("Reserved16");
            info.GetInt32("Reserved17");
            object reserved18 = info.GetValue("Reserved18", typeof(object));
            object reserved19 = info.GetValue("Reserved19", typeof(object));
            // The array's dimensions come from the stream and are not checked against Width or
            // Height.
            mPixel = (short[,])info.GetValue("Pixel", typeof(short[,]));
            info.GetInt32("Reserved20");
            info.GetInt32("Reserved21");
            object reserved22 = info.GetValue("Reserved22", typeof(object));
            object reserved23 = info.GetValue("Reserved23", typeof(object));
        }
        /// <summary>
        /// The base constructor runs first and builds the settings list; this then allocates zeroed
        /// pixels and records the size.
        /// </summary>
        internal BackgroundFrame(int width, int height)
        {
            mPixel = new short[height,width];
            mWidth = width;
            mHeight = height;
        }
        /// <summary>
        /// Leaves Pixel null and Width and Height zero until they are set through the properties.
        /// </summary>
        internal BackgroundFrame()
        {
        }
        #endregion
        #region ISerializable Member
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Base keys go in first; the names below must match those read by the deserializing
            // constructor.
            base.GetObjectData(info, context);
            info.AddValue("Reserved16", 0);
            info.AddValue("Reserved17", 0);
            info.AddValue("Reserved18", null, typeof(object));
            info.AddValue("Reserved19", null, typeof(object));
            info.AddValue("Pixel", mPixel);
            info.AddValue("Reserved20", 0);
            info.AddValue("Reserved21", 0);
            info.AddValue("Reserved22", null, typeof(object));
            info.AddValue("Reserved23", null, typeof(object));
        }
        #endregion

        /// <summary>
        /// Same pattern as BitmapStruct: the finalizer is suppressed, and with no finalizer of its
        /// own there is nothing further to run.
        /// </summary>
        public void __dtor()
        {
            GC.SuppressFinalize(this);
        }
    };
    #endregion
}
