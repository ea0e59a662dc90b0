/*
 * Provides the shared base for camera classes: derived cameras override the streaming, grabbing,
 * format, frame-rate, gain, shutter and I/O hooks, which here return neutral defaults such as
 * null, -1, false or nothing. State changes reach listeners through protected raise_ methods. A
 * background reference is built in two steps. AcquireBackgroundReference sizes mBGRAccumulator
 * from the newest raw frame and sets mBGRFlag, then each AcquireBackgroundReferenceCycle call adds
 * the newest frame until mBGRnFrames are summed, when the sum is scaled, clamped and stored as
 * mBackgroundFrame. VideoFormatChangedChecks compares that reference with the current geometry,
 * and the calibration methods rescale mEnergyDensityMultiplier.
 * The members at the end serve the camera drivers: start-up state, the grab thread and its loop,
 * frames built from a grabbed image, and the automatic exposure cycle.
 */
using System;
using System.Collections;
using System.Threading;
using System.Runtime.InteropServices;

namespace CALVATRA.Video
{
	/// <summary>
	/// Abstract class providing the MVC (Model-View-Controller) cental component of a working camera.
	/// 
	/// <para>
	/// The purpose of the Camera class is to provide a single class that derived
	/// class objects use to interface to the application, and which will enforce
	/// compliance with an object-oriented camera model.
	/// </para>
	/// <para>
	/// The idea is to make all cameras appear as one in a polymorphic sense.  It
	/// relies on each specific camera class (derived from Camera) maintaining 
	/// a list of the properties that determine how the camera operates.
	/// </para>
	/// <para>
	/// Developing a factor
	/// into the design of the camera class is that camera settings tend to 
	/// interfere with each other.  A classic example is that setting the
	/// gain may cause a corresponding drop in dark level.
	/// </para>
	/// </summary>
	[Serializable()]
	public abstract class Camera : VideoSource
	{
		#region Events
		/// <summary>
		/// Occurs when camera starts streaming frames.
		/// </summary>
		public event System.EventHandler Started;
		/// <summary>
		/// Occurs when camera stops the video stream.
		/// </summary>
		public event System.EventHandler Stopped;

		/// <summary>
		/// Occurs when camera has run out of available memory.
		/// </summary>
		public event System.EventHandler NotifyStopForInsufficientMemory;

		/// <summary>
		/// Occurs when camera begins the process of closing, and all configuration settings are arriving
		/// at their default initialization values.
		/// </summary>
		public event System.EventHandler ShuttingDown;

		/// <summary>
		/// This is an event of the type BooleanEventHandler and can be used to disable
		/// any controls that would interfere with a start or a stop.
		/// </summary>
		public event BooleanEventHandler StartStopLock;

		/// <summary>
		/// Occurs if an abnormal, uninterrupted sequenece of frame grabs occurs.
		/// </summary>
		protected event System.EventHandler AbnormalStop;

		/// <summary>
		/// Occurs if a camera in the list of applicable cameras experiences a change in video format.
		/// </summary>
		public event System.EventHandler VideoFormatChanged;

		/// <summary>
		/// Occurs if a camera in the list of applicable cameras experiences a change in frame rate.
		/// </summary>
		/// <remarks>
		/// The event is raised from the protected method
		/// <see cref="Camera.raise_FrameRateChanged"></see>.
		/// </remarks>
		public event System.EventHandler FrameRateChanged;

		/// <summary>
		/// Occurs if a change has been made in one of the setting item structures.
		/// <example>
		/// For example, the shutter time may have changed.
		/// </example>
		/// </summary>
		public event CameraPropertyEventHandler SettingChanged;

		/// <summary>
		/// Occurs if for any reason the cameras set of setting items is changed -- typically by loading configuration from a Key-Value list.
		/// </summary>
		public event CameraPropertyEventHandler PropertySetChanged;

		/// <summary>
		/// Occurs if the external trigger setting changes.
		/// </summary>
		public event BooleanEventHandler ExternalTriggerSwitchedTo;

		/// <summary>
		/// Occurs when camera begins to recognize the trigger signal.
		/// </summary>
		/// <remarks>
		/// This is a BooleanEventHandler event initiated from the protected method:
		/// <c>raise_TriggerCircuitRecognized(object sender, BooleanEventArgs e)</c>.
		/// </remarks>
		public event BooleanEventHandler TriggerCircuitRecognized;

		/// <summary>
		/// Refreshes the trigger period setting in an external trigger recording method.
		/// </summary>
		public event DoubleEventHandler HereIsTriggerPeriodMS;

		/// <summary>
		/// Sends the number of background frames acquired so far.
		/// </summary>
		public event IntegerEventHandler AcquireBackgroundReferenceFrameCount;

		/// <summary>
		/// Occurs if the background subtraction on the current frame is enabled.
		/// </summary>
		public event BooleanEventHandler BackgroundSubtractionEnabled;

		/// <summary>
		/// Occurs when acquistion of the set of references frames begins or ends.
		/// </summary>
		public event BooleanEventHandler AcquireBackgroundReferenceInProgress;

		/// <summary>
		/// Occurs when a set of background reference frames are available for use.
		/// </summary>
		public event BooleanEventHandler CompatibleBackgroundReferenceFrameAvailable;

		/// <summary>
		/// Abort background subtraction acquisition event.
		/// </summary>
		public event EventHandler AbortAcquireBackgroundReference;
		#endregion

		#region Event Raisers
		/// <summary>
		/// Raises the <see cref="Started"/> event.
		/// </summary>
		protected void raise_Started( object sender, System.EventArgs e )
		{
			// The delegate is copied into a local so that a handler removed on another thread
			// between the null test and the call cannot leave a null to invoke; every raise_
			// method below uses the same pattern.
			System.EventHandler handler = Started;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="Stopped"/> event.
		/// </summary>
		protected void raise_Stopped( object sender, System.EventArgs e )
		{
			System.EventHandler handler = Stopped;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="NotifyStopForInsufficientMemory"/> event.
		/// </summary>
		protected void raise_NotifyStopForInsufficientMemory( object sender, System.EventArgs e )
		{
			System.EventHandler handler = NotifyStopForInsufficientMemory;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="ShuttingDown"/> event.
		/// </summary>
		protected void raise_ShuttingDown( object sender, System.EventArgs e )
		{
			System.EventHandler handler = ShuttingDown;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="StartStopLock"/> event.
		/// </summary>
		protected void raise_StartStopLock( object sender, BooleanEventArgs e )
		{
			BooleanEventHandler handler = StartStopLock;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="AbnormalStop"/> event.
		/// </summary>
		protected void raise_AbnormalStop( object sender, System.EventArgs e )
		{
			// AbnormalStop is declared protected, so only this class and derived classes can
			// attach handlers to what this raises.
			System.EventHandler handler = AbnormalStop;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="VideoFormatChanged"/> event.
		/// </summary>
		protected void raise_VideoFormatChanged( object sender, System.EventArgs e )
		{
			System.EventHandler handler = VideoFormatChanged;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="FrameRateChanged"/> event.
		/// </summary>
		protected void raise_FrameRateChanged( object sender, System.EventArgs e )
		{
			System.EventHandler handler = FrameRateChanged;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="SettingChanged"/> event.
		/// </summary>
		protected void raise_SettingChanged( object sender, CameraPropertyEventArgs e )
		{
			CameraPropertyEventHandler handler = SettingChanged;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="PropertySetChanged"/> event.
		/// </summary>
		protected void raise_PropertySetChanged( object sender, CameraPropertyEventArgs e )
		{
			CameraPropertyEventHandler handler = PropertySetChanged;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="ExternalTriggerSwitchedTo"/> event.
		/// </summary>
		protected void raise_ExternalTriggerSwitchedTo( object sender, BooleanEventArgs e )
		{
			BooleanEventHandler handler = ExternalTriggerSwitchedTo;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="TriggerCircuitRecognized"/> event.
		/// </summary>
		protected void raise_TriggerCircuitRecognized( object sender, BooleanEventArgs e )
		{
			BooleanEventHandler handler = TriggerCircuitRecognized;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="HereIsTriggerPeriodMS"/> event.
		/// </summary>
		protected void raise_HereIsTriggerPeriodMS( object sender, DoubleEventArgs e )
		{
			DoubleEventHandler handler = HereIsTriggerPeriodMS;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="AcquireBackgroundReferenceFrameCount"/> event.
		/// </summary>
		protected void raise_AcquireBackgroundReferenceFrameCount( object sender, IntegerEventArgs e )
		{
			// Receives the running count after each summed frame, from 1 up to mBGRnFrames for a
			// complete run.
			IntegerEventHandler handler = AcquireBackgroundReferenceFrameCount;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="BackgroundSubtractionEnabled"/> event.
		/// </summary>
		protected void raise_BackgroundSubtractionEnabled( object sender, BooleanEventArgs e )
		{
			// DisableSubtractBackground raises this with false.
			BooleanEventHandler handler = BackgroundSubtractionEnabled;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="AcquireBackgroundReferenceInProgress"/> event.
		/// </summary>
		protected void raise_AcquireBackgroundReferenceInProgress( object sender, BooleanEventArgs e )
		{
			// Raised with true when AcquireBackgroundReference starts a run and with false when
			// AcquireBackgroundReferenceCycle has stored the finished reference.
			BooleanEventHandler handler = AcquireBackgroundReferenceInProgress;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="CompatibleBackgroundReferenceFrameAvailable"/> event.
		/// </summary>
		protected void raise_CompatibleBackgroundReferenceFrameAvailable( object sender, BooleanEventArgs e )
		{
			// Raised with true when averaging finishes and with false by
			// DisableSubtractBackground; VideoFormatChangedChecks raises it with either value.
			BooleanEventHandler handler = CompatibleBackgroundReferenceFrameAvailable;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}

		/// <summary>
		/// Raises the <see cref="AbortAcquireBackgroundReference"/> event.
		/// </summary>
		protected void raise_AbortAcquireBackgroundReference( object sender, System.EventArgs e )
		{
			// AcquireBackgroundReference raises this when averaging is requested while the camera
			// is not streaming, so listeners learn that no run started.
			System.EventHandler handler = AbortAcquireBackgroundReference;
			if ( handler != null )
			{
				handler( sender, e );
			}
		}
		#endregion

		#region Fields
		// Fields below are conventional in nature

		/// <summary>
		/// Pixelink device is open.
		/// </summary>
		static public bool PixelinkOpen = false;

		/// <summary>
		/// Number of remaining times to attempt to open a device.
		/// </summary>
		public int mTries;

		/// <summary>
		/// Option flag for testing, e.g., recording green LED intensity signal at various stages.
		/// </summary>
		public int testpoint;

		/// <summary>
		/// Ticks between hard disk writes.
		/// </summary>
		public int ticksbetween;

		/// <summary>
		/// Current tick count.
		/// </summary>
		public int ticks;

		/// <summary>
		/// Video format changing by main application and PxLCamera within thread controlled by PxLCamera.
		/// </summary>
		public System.Threading.Mutex mVideoFormatMutex;

		// Fields below are Shared among classes derived from Camera

		/// <summary>
		/// Set to true if the camera is streaming.
		/// </summary>
		protected bool mStreaming;

		/// <summary>
		/// If equal to true, allow grab. This is set equal to true if your computer is too slow and grabsstart working faster than they finish in PixelinkGrab.
		/// </summary>
		protected bool mAllowGrab;

		/// <summary>
		/// Discard. If set to true, discard the current frame grab.
		/// </summary>
		protected bool mDiscard;

		/// <summary>
		/// Counter for the number of times auto exposure control has been executed.
		/// </summary>
		protected int mAutoExposureCount;

		/// <summary>
		/// Enumeration used to determine shutter incrementation step in automatic exposure control.
		/// </summary>
		protected AutoExposureStep mAutoExposShutterStep;

		/// <summary>
		/// Enumeration to remember shutter direction adjustment in automatic exposure control.
		/// </summary>
		protected AutoExposureDirection mnPrevShutterDirection;

		/// <summary>
		/// Enumeration for gain step in automatic exposure control.
		/// </summary>
		protected AutoExposureStep mAutoExposGainStep;

		/// <summary>
		/// Enumeration to remember gain direction adjustment, increment or decrement, in automatic exposure control.
		/// </summary>
		protected AutoExposureDirection mnPrevGainDirection;

		/// <summary>
		/// Finish grab.
		/// </summary>
		protected System.DateTime mFinishGrab;

		/// <summary>
		/// Thread used for timing grab.
		/// </summary>
		protected System.Threading.Thread mGrabThread;

		/// <summary>
		/// Start grab.
		/// </summary>
		protected System.Threading.ThreadStart mGrabStart;

		/// <summary>
		/// Interlock.
		/// </summary>
		protected System.Threading.Mutex mInterlock;

		/// <summary>
		/// List to store video formats.
		/// </summary>
		protected SortedList mVideoFormatParameterList;

		/// <summary>
		/// List for frame rates.
		/// </summary>
		protected SortedList mFrameRateList;

		/// <summary>
		/// List of settings.
		/// </summary>
		protected System.Collections.ArrayList mSetting;
		/// <summary>
		/// Interrupt automatic exposure, e.g., when dark level control starts.
		/// </summary>
		protected bool mInterruptAutomaticExposure;

		/// <summary>
		/// Temporarily store shutter time.
		/// </summary>
		protected double mdStoreShutterTime;

		/// <summary>
		/// Temporarily store gain.
		/// </summary>
		protected double mdStoreGain;

		/// <summary>
		/// True if Camera is externally triggered.  Need not be recognized, but there is a trigger capability.
		/// </summary>
		protected bool mExternalTriggerAvailable;

		/// <summary>
		/// Number of Ticks to add to the current <c>TimeStamp</c>.
		/// </summary>
		/// <remarks>
		/// Used in connction with the last available <c>TimeStamp</c>.
		/// </remarks>
		protected long mTicksAdd;

		/// <summary>
		/// AVI frame discard pool.
		/// </summary>
		protected SortedList mRawFrameDiscardPool;

		/// <summary>
		/// Template frame copied at the start of background averaging.
		/// </summary>
		protected SingleVideoFrame mBGRTemplate;

		/// <summary>
		/// Accumulate here background frame data.
		/// </summary>
		protected int[] mBGRAccumulator;

		/// <summary>
		/// Background frame average flag.
		/// </summary>
		protected bool mBGRFlag;

		/// <summary>
		/// Number of frames to be averaged (background).
		/// </summary>
		protected int mBGRnFrames;

		/// <summary>
		/// Index in the background frame average.
		/// </summary>
		protected int mBGRIndex;
		#endregion

		#region Constructors
		/// <summary>
		/// Initialize the Camera object
		/// </summary>
		/// <remarks>
		/// Clears the background reference and resets the automatic exposure steps and directions.
		/// </remarks>
		protected void Init()
		{
			// Dropping the reference and clearing mBGRFlag leaves no averaging run active, and
			// VideoFormatChangedChecks reports no compatible reference until a new one is
			// acquired.
			mBackgroundFrame = null;
			mBackgroundSubtractionEnabled = false;
			mBGRFlag = false;
			// Both exposure controllers start with the smallest step and an upward direction;
			// IncreaseAutoExposStep and DecreaseAutoExposStep move the steps from here.
			mAutoExposShutterStep = AutoExposureStep.ShortStep;
			mnPrevShutterDirection = AutoExposureDirection.Up;
			mAutoExposGainStep = AutoExposureStep.ShortStep;
			mnPrevGainDirection = AutoExposureDirection.Up;
		}
		#endregion

		#region Properties
		/// <summary>
		/// True if camera is streaming.
		/// </summary>
		public bool IsStreaming
		{
			get
			{
				// Reflects mStreaming, which derived classes maintain; AcquireBackgroundReference
				// will not start a run while it is false.
				return mStreaming;
			}
		}

		/// <summary>
		/// True while the frame averaging thread runs.
		/// </summary>
		/// <remarks>
		/// Setting false tells the thread to end, wakes it and waits up to a second for it.
		/// Setting true applies AveragingMethod again, which starts the thread if Averaging is
		/// selected and none is running.
		/// </remarks>
		public bool AveragingThreadIsAlive
		{
			get
			{
				return ( mAveragingThread != null ) && mAveragingThread.IsAlive;
			}
			set
			{
				mContinueAveraging = value;
				if ( value == true )
				{
					AveragingMethod = mAveragingMethod;
				}
				else if ( mAveragingReset != null )
				{
					mAveragingReset.Set();
					if ( mAveragingThread != null )
					{
						mAveragingThread.Join( 1000 );
					}
				}
			}
		}
		#endregion

		#region Public Methods

		/// <summary>
		/// Clean up on closing a camera object.
		/// </summary>
		public virtual void Close()
		{
		}

		/// <summary>
		/// Start grab loop.
		/// </summary>
		public virtual void Start()
		{
		}

		/// <summary>
		/// Stop grab loop.
		/// </summary>
		public virtual void Stop()
		{
		}

		/// <summary>
		/// Grab raw video frames in quick timing.
		/// </summary>
		protected virtual void GrabVideo()
		{
		}

		/// <summary>
		/// Grab raw frame when Mode == ContinuousImage.
		/// </summary>
		protected virtual void GrabImage()
		{
		}

		/// <summary>
		/// Grab raw frame when Mode == ContinuousImage and ExternalTrigger == true.
		/// </summary>
		protected virtual void GrabImageExternalTrigger()
		{
		}

		/// <summary>
		/// Return a list of available video modes
		/// </summary>
		/// <value>
		/// enumerate a list of video formats, and store the data in
		/// mVideoFormatList and return this value as the video format list.
		/// </value>
		/// <returns>
		/// Returns Video format list derived from camera as a Video format struct.
		/// </returns>
		public override SortedList VideoFormatList
		{
			get
			{
				// The enumeration runs on every read so the list follows the current camera state;
				// its return value is ignored and the getter returns whatever the enumeration left
				// in mVideoFormatList.
				this.EnumerateVideoFormats();
				return this.mVideoFormatList;
			}
		}

		/// <summary>
		/// Set the current video format by index into mVideoFormatList.  Updates related variables.
		/// </summary>
		/// <returns>
		/// Returns an object containing the VideoFormat.
		/// </returns>
		public virtual object VideoFormatKey
		{
			get
			{
				// The base class has no format keys, so reads give null and the setter below
				// ignores writes.
				return null;
			}

			set
			{
			}
		}

		/// <summary>
		/// Conventional access to number of bits accorded to each 
		/// pixel from the sampling A-D converter.
		/// </summary>

		public virtual int NumberOfBits
		{
			// Writes to the base property are ignored, and there is no getter.
			set
			{
			}
		}

		/// <summary>
		/// True if subclass supports frame grabber returns 8-bit video.
		/// </summary>

		public virtual bool Is8BitsAvailable
		{
			get
			{
				// Default capability answers are true for 8-bit and 10-bit output and false for
				// 16-bit, unless a derived camera overrides them.
				return ( true );
			}
		}

		/// <summary>
		/// True if subclass supports frame grabber returns 10-bit video.
		/// </summary>

		public virtual bool Is10BitsAvailable
		{
			get
			{
				return ( true );
			}
		}
		
		/// <summary>
		/// True if subclass supports frame grabber returns 16-bit video.
		/// </summary>
		
		public virtual bool Is16BitsAvailable
		{
			get
			{
				return ( false );
			}
		}

		/// <summary>
		/// Maximum pixel value for the current AD conversion sampling.
		/// </summary>

		public virtual int MaxPixelBits
		{
			get
			{
				// The default maximum is 10 bits, matching the 10-bit capability reported above.
				return ( 10 );
			}
		}

		/// <summary>
		/// Force the video format to be current, also sizing the
		/// image buffer and adjusting the display.
		/// </summary>
		/// <value>
		/// This method must be overridden.
		/// </value>
		/// <returns>
		/// Return a sorted list of video formats.
		/// </returns>
		protected virtual SortedList EnumerateVideoFormats()
		{
			// The base version reports no formats; VideoFormatList returns the mVideoFormatList
			// field, so only an override that fills that field produces a list.
			return ( null );
		}

		/// <summary>
		/// Checks whether the background reference frame matches the current video format
		/// and reports the result.
		/// </summary>
		protected void VideoFormatChangedChecks()
		{
			// Starts false, so a missing reference frame is reported as incompatible.
			bool compatible = false;
			// All four dimensions must match: Width and Height as well as PixelWidth and
			// PixelHeight. For example, a 640 by 480 reference checked against a 320 by 240
			// current format fails on the first pair.
			if ( ( mBackgroundFrame != null ) &&
				( ( this.mBackgroundFrame.Width == this.mWidth ) && ( this.mBackgroundFrame.Height == this.mHeight ) ) &&
				( ( this.mBackgroundFrame.PixelWidth == this.mPixelWidth ) && ( this.mBackgroundFrame.PixelHeight == this.mPixelHeight ) )
				)
			{
				compatible = true;
			}
			// The result is raised whether it is true or false, so listeners hear both when a
			// reference becomes usable and when a format change makes it unusable.
			raise_CompatibleBackgroundReferenceFrameAvailable( this, new BooleanEventArgs( compatible ) );
		}

		/// <summary>
		/// Return the frame rate measured over the last stored frames.
		/// </summary>
		public double ActualFrameRate
		{
			get
			{
				int nStart, nEnd;
				System.TimeSpan		t;
				System.DateTime		tEnd, tStart;

				// Scan the last 10 frames.
				nEnd = this.mRawFrame.Count - 1;
				// nStart steps back ten indices so the rate spans ten frame intervals; with fewer
				// stored frames it is clamped to the first index and fewer intervals are used.
				nStart = nEnd - 10;
				if ( nStart < 0 )
				{
					nStart = 0;
				}

				// Times come from the frames at the chosen positions in the SortedList's key
				// order, with the highest index taken as the end of the span.
				tStart = ( (VideoFrame) this.mRawFrame.GetByIndex( nStart ) ).TimeStamp;
				tEnd = ( (VideoFrame) this.mRawFrame.GetByIndex( nEnd ) ).TimeStamp;
				t = tEnd - tStart;
				// The rate is intervals divided by elapsed seconds: eleven frames whose timestamps
				// span 0.5 s give 10 / 0.5 = 20 frames per second. With a single stored frame both
				// counts are zero and the double division yields NaN.
				return ( (double) ( nEnd - nStart ) / (double) ( t.TotalSeconds ) );
			}
		}

		/// <summary>
		/// Get the current list of frame rates.
		/// </summary>
		/// <remarks>
		/// Gets the mFrameRateList sortedList.
		/// </remarks>
		public System.Collections.SortedList FrameRateList
		{
			get
			{
				// As with VideoFormatList, the enumeration refreshes mFrameRateList on each read
				// and its return value is ignored.
				this.EnumerateFrameRates();

				return ( this.mFrameRateList );
			}
		}

		/// <summary>
		/// Enumerate the frame rates available for the current format.
		/// </summary>
		protected virtual SortedList EnumerateFrameRates()
		{
			return ( null );
		}

		/// <summary>
		/// Return the current frame rate key.
		/// </summary>
		public virtual object FrameRateKey
		{
			get
			{
				// The base class has no frame-rate keys: reads return null and the setter does
				// nothing.
				return ( null );
			}
			set
			{
			}
		}

		/// <summary>
		/// Get a copy of a setting.
		/// </summary>
		/// <value>
		/// get clones the setting in the appropriate slot in the <see cref="Camera.mSetting"></see>.
		/// </value>
		/// <remarks>
		/// The get is the only interface available to other places in the software using the camera class.
		/// </remarks>
		[System.Runtime.CompilerServices.IndexerName( "Setting" )]
		public virtual SettingStruct this[ CameraProperty index ]
		{
			get
			{
				// The enum value is cast to an int position in mSetting, so mSetting must hold one
				// SettingStruct per CameraProperty in enum order; the getter hands back the result
				// of Clone rather than the stored object.
				return (SettingStruct)((SettingStruct)this.mSetting[(int)index]).Clone();
			}
			// The base setter is empty, so writes through the indexer have no effect unless
			// overridden.
			set
			{
			}
		}

		/// <summary>
		/// Interrupt auto exposure measurement when set equal to True.
		/// </summary>
		public bool InterruptAutomaticExposure
		{
			set
			{
				// Either branch copies the written value, so mInterruptAutomaticExposure always
				// ends equal to what was assigned.
				if ( value == true )
				{
					mInterruptAutomaticExposure = true;
				}
				else
				{
					mInterruptAutomaticExposure = false;
				}
			}
		}

		/// <summary>
		/// Convert a dark level value to the closest matching camera dark level setting
		/// </summary>
		/// <param name="darkLevelLevel">
		/// dark level to be converted
		/// </param>
		public virtual int GetDarkLevelSettingFromLevel( double darkLevelLevel )
		{
			// -1 is the base answer for this and the gain and shutter conversions below unless a
			// derived camera overrides them.
			return ( -1 );
		}

		/// <summary>
		/// Convert a dB quantity to the closest matching camera gain setting
		/// </summary>
		/// <param name="gain_dB">
		/// </param>
		/// <returns>
		/// return value is the integer value of the gain setting.
		/// </returns>
		public virtual int GetGainSettingFrom_dB( double gain_dB )
		{
			return ( -1 );
		}

		/// <summary>
		/// Convert a camera gain setting to dB.
		/// </summary>
		/// <param name="gainSetting"></param>
		/// <returns>Returns gain in dB equivalent to input setting value.</returns>
		public virtual double GetGain_dB( int gainSetting )
		{
			return ( -1.0 );
		}

		/// <summary>
		/// Increase exposure; steep, moderate and slight 
		/// exposure step options can be specified.
		/// </summary>
		/// <param name="Step"></param>
		public void IncreaseAutoExposStep( ref AutoExposureStep Step )
		{
			// Casting both sides to int compares the enum's underlying values. Short moves to
			// Medium, Medium to Long, and Long is left unchanged, so the step saturates at its
			// largest size.
			if ( (int) Step == (int) AutoExposureStep.ShortStep )
			{
				Step = AutoExposureStep.MediumStep;
			}
			else if ( (int) Step == (int) AutoExposureStep.MediumStep )
			{
				Step = AutoExposureStep.LongStep;
			}
		}

		/// <summary>
		/// Decrease exposure; steep, moderate and slight 
		/// exposure step options can be specified.
		/// </summary>
		/// <param name="Step"></param>
		public void DecreaseAutoExposStep( ref AutoExposureStep Step )
		{
			// This is the mirror of IncreaseAutoExposStep: Long moves to Medium, Medium to Short,
			// and Short stays where it is.
			if ( (int) Step == (int) AutoExposureStep.LongStep )
			{
				Step = AutoExposureStep.MediumStep;
			}
			else if ( (int) Step == (int) AutoExposureStep.MediumStep  )
			{
				Step = AutoExposureStep.ShortStep;
			}
		}

		/// <summary>
		/// Increment camera gain.
		/// </summary>
		public unsafe void IncrementGainIndB( int* gnVal, double IncrGain)
		{
			// Gain is changed in dB rather than raw setting units: the setting is converted to dB,
			// the increment is added, and the sum is converted back and written through the
			// pointer. For example, a setting worth 6.0 dB with IncrGain 0.5 asks for the setting
			// closest to 6.5 dB. With the base conversions, which return -1.0 and -1, the value
			// written is -1.
			double gain_dB = this.GetGain_dB(*gnVal);
			gain_dB += IncrGain;
			*gnVal = this.GetGainSettingFrom_dB(gain_dB);
		}

		/// <summary>
		/// Set shutter gain increment.
		/// </summary>
		/// <param name="dIncr">a double</param>
		/// <param name="AutoExposShutterStep">enumeration object</param>
		public unsafe void SetShutterIncr(Double* dIncr, AutoExposureStep AutoExposShutterStep )
		{
			// The value is chosen from the mAutoExposShutterStep field: 1.04 for the short step,
			// 1.09 for medium and 1.122 for anything else, so longer steps write larger values
			// through dIncr.
			if ( (int) mAutoExposShutterStep == (int) AutoExposureStep.ShortStep )
			{
				*dIncr = 1.04;
			}
			else if ( mAutoExposShutterStep == AutoExposureStep.MediumStep )
			{
				*dIncr = 1.09;
			}
			else
			{
				*dIncr = 1.122;
			}
		}

		/// <summary>
		/// Return shutter time setting.
		/// </summary>
		/// <param name="shutterDuration"></param>
		/// <returns></returns>
		public virtual int GetShutterSettingFromDuration( double shutterDuration )
		{
			return ( -1 );
		}

		/// <summary>
		/// Run one cycle of automatic exposure control.
		/// </summary>
		/// <remarks>
		/// Overridden classes do the camera-specific data manipulation here.
		/// </remarks>
		protected virtual void CycleAutoExposure()
		{
		}

		/// <summary>
		/// Returns true from Camera object if the camera supports an external trigger software that also has hardware ability implemented
		/// </summary>
		public bool ExternalTriggerAvailable
		{
			get
			{
				return ( mExternalTriggerAvailable );
			}
		}

		/// <summary>
		/// Enable continuous query of the trigger period when True.
		/// </summary>
		public virtual bool ContinuouslyQueryTriggerPeriod
		{
			get
			{
				// The base camera never queries the trigger period continuously, and its setter
				// ignores writes.
				return ( false );
			}
			set
			{
			}
		}

		/// <summary>
		/// Returns true if hardware supports trigger output delay.
		/// </summary>
		public virtual bool TriggerOutputDelayAvailable
		{
			get
			{
				// The base camera reports no trigger output delay.
				return ( false );
			}
		}

		/// <summary>
		/// Method raises a firmware test to ensure the camera is actually externally triggered.
		/// </summary>
		public virtual void VerifyTriggerFirmwareVersion()
		{
		}

		/// <summary>
		/// PixelMaxValue wraps a call to the current raw frame
		/// to return the maximum raw pixel value from which to calculate 
		/// percentage of pixel fill among other calculations.
		/// </summary>
			
		protected int PixelMaxValue()
		{
			int n;

			// Any exception from the frame is caught, including the one from a null current frame.
			// -1 is then returned, so callers must treat a negative result as no value.
			try
			{
				n = mCurrentRawVideoFrame.GetRawPixelMaxValue();
			}
			catch ( Exception e )
			{
				// Logging happens only when both error logging and exception logging are switched
				// on in Globals.
				if ( ( Globals.LogErrors == true ) && ( Globals.LogExceptions == true ) )
				{
					Globals.LogExceptionToErrorLog( e, this, "PixelMaxValue" );
				}
				n = -1;
			}

			return ( n );
		}

		/// <summary>
		/// Calibrate the % pixel fill display to a total power input from the experimenter.
		/// </summary>
		/// <param name="totalPower"></param>
		/// <param name="thresholdFraction"></param>
		public void CalibrateTotalPower( double totalPower, double thresholdFraction )
		{
			double entity;
			// The multiplier is scaled by desired over measured power. With
			// mEnergyDensityMultiplier 2.0, a measured 50 and a totalPower of 100, it becomes 2.0
			// × 100 / 50 = 4.0. Each call multiplies onto the value left by the previous one.
			entity = this.CurrentReadFrame.GetTotalPower( thresholdFraction );
			// A measured total of zero makes the double division give infinity, or NaN when
			// totalPower is also zero, and that value is stored.
			mEnergyDensityMultiplier = mEnergyDensityMultiplier * ( totalPower / entity );
		}

		/// <summary>
		/// Calibrate display energy density to arbitrary fixed value.
		/// </summary>
		/// <param name="totalPower"></param>
		public void CalibrateTotalPower( double totalPower )
		{
			double entity;
			// Uses the same scaling as the threshold form, but the measurement comes from the
			// GetTotalPower overload that takes no threshold.
			entity = this.CurrentReadFrame.GetTotalPower();
			mEnergyDensityMultiplier = mEnergyDensityMultiplier * ( totalPower / entity );
		}

		/// <summary>
		/// Start acquiring a background reference frame averaged over a number of frames.
		/// </summary>
		/// <param name="numberOfFramesToAverage">Number of frames to average for background reference</param>
		public unsafe void AcquireBackgroundReference( int numberOfFramesToAverage )
		{
			// A run already in progress is left alone, so repeated requests while mBGRFlag is true
			// neither restart the run nor resize the accumulator.
			if ( mBGRFlag == false )
			{
				if ( mStreaming == false )
				{
					// Averaging needs incoming frames, so when the camera is not streaming
					// listeners are told the request was abandoned and no averaging state changes.
					raise_AbortAcquireBackgroundReference( this, System.EventArgs.Empty );
				}
				else
				{
					SingleVideoFrame video;
					int nRaw;

					this.mBGRnFrames = numberOfFramesToAverage;
					// The newest raw frame fixes the geometry; its shallow copy becomes
					// mBGRTemplate, which AcquireBackgroundReferenceCycle compares each later
					// frame against.
					video = (SingleVideoFrame) this.mRawFrame.GetByIndex( mRawFrame.Count - 1 );
					mBGRTemplate = video.ShallowCopy();
					// The accumulator length is the raw buffer size in samples, including any
					// padding at row ends. Rows of 648 bytes over 240 lines give 155520 bytes,
					// which is 77760 ints for 16-bit data, while an 8-bit frame uses one int per
					// byte.
					nRaw = mBGRTemplate.RawBytesPerRow * mBGRTemplate.Height;
					int[] oPixel = new int[ nRaw / ( ( mBGRTemplate.RawPixel16 == (ushort*) 0 ) ? 1 : 2 ) ];
					oPixel.Initialize();
					mBGRAccumulator = oPixel;
					mBGRIndex = 0;
					// The flag goes up last, after the accumulator and index are in place, so
					// anything checking mBGRFlag finds the run already set up.
					mBGRFlag = true;
					raise_AcquireBackgroundReferenceInProgress( this, new BooleanEventArgs( true ) );
				}
			}
		}

		/// <summary>
		/// Prevent on-line changes to set reference frame.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected override void DisableSubtractBackground( object sender, System.EventArgs e )
		{
			// Only turns subtraction off and reports the reference as unusable; mBackgroundFrame
			// itself is kept.
			mBackgroundSubtractionEnabled = false;
			raise_BackgroundSubtractionEnabled( this, new BooleanEventArgs( false ) );
			raise_CompatibleBackgroundReferenceFrameAvailable( this, new BooleanEventArgs( false ) );
		}

		/// <summary>
		/// Cycle acquisition of background frames.
		/// </summary>
		protected unsafe void AcquireBackgroundReferenceCycle()
		{
			SingleVideoFrame video;
			int n;
			int nPixels;
			int nBgr;

			// Each cycle adds the newest frame in mRawFrame. The reader lock is taken with a 1000
			// ms timeout and keeps out writers that use the same lock until the release at the
			// end; ReaderWriterLock throws ApplicationException if the timeout passes.
			video = (SingleVideoFrame) this.mRawFrame.GetByIndex( mRawFrame.Count - 1 );
			video.Lock.AcquireReaderLock( 1000 );
			// Width, height and row stride are compared to mBGRTemplate; any difference means the
			// accumulator no longer fits this frame's layout.
			if ( ( video.Width != this.mBGRTemplate.Width ) || ( video.Height != this.mBGRTemplate.Height ) ||
				( video.RawBytesPerRow != this.mBGRTemplate.RawBytesPerRow )
			)
			{
				// Set up so when user reselects the same format they get another averaging run.
				this.mBGRFlag = false;

				// ...and we just go off and average again.
				this.AcquireBackgroundReference( mBGRnFrames );
			}
			// When still streaming, the restart above rebuilds the accumulator and template from
			// the newest frame with mBGRIndex at 0, so this frame becomes the first of the new
			// run. For 16-bit data, sample n is read at byte offset 2n from RawPixel16. Sums of
			// 16-bit samples stay within int range for runs of up to 32768 frames.
			if ( video.RawPixel16 != (ushort*) 0 )
			{
				for ( n = 0; n < this.mBGRAccumulator.Length; n ++ )
				{
					this.mBGRAccumulator[n] = *(ushort*) ( n * 2 + (long) video.RawPixel16 ) +
						this.mBGRAccumulator[n]; 
				}
			}
			else if ( video.RawPixel8 != (byte*) 0 )
			{
				// 8-bit frames add one byte per accumulator entry. A frame with neither buffer set
				// adds nothing but still counts toward the run.
				for ( nPixels = 0; nPixels < this.mBGRAccumulator.Length; nPixels ++ )
				{
					this.mBGRAccumulator[nPixels] = (int) (*(byte*) ((long) video.RawPixel8 + nPixels ) ) + 
						this.mBGRAccumulator[nPixels]; 
				}
			}
			// mBGRIndex counts the frames summed so far; reaching mBGRnFrames ends the run.
			this.mBGRIndex ++;
			raise_AcquireBackgroundReferenceFrameCount( this, new IntegerEventArgs( this.mBGRIndex ) );
			if ( this.mBGRIndex >= this.mBGRnFrames )
			{
				// Resetting the index and flag ends the run here, so a later
				// AcquireBackgroundReference call can start a new one.
				this.mBGRIndex = 0;
				this.mBGRFlag = false;
				// Each stored value is 0.5 × scale × (mean − zero level), with a scale of 256 for
				// 8-bit and 1 for 16-bit frames. For 8-bit data averaged over 4 frames, a sum of
				// 400 times 256 / 4 × 0.5 = 32 gives 12800; with RawZeroLevel 10 the offset is 256
				// × 10 × 0.5 = 1280, which leaves 11520.
				double dScaleFactor = (double) ( ( ( video.RawPixel16 == (ushort*) 0 )
					? 256
					: 1 ) ) / (double) this.mBGRnFrames * 0.5;
				double dZeroLevel = ( ( ( video.RawPixel16 == (ushort*) 0 )
					? 256
					: 1 ) ) * video.RawZeroLevel * 0.5;
				for ( nBgr = 0; nBgr < mBGRAccumulator.Length; nBgr ++ )
				{
					// Math.Round with no mode uses round-half-to-even, so a value of exactly 2.5
					// becomes 2 and 3.5 becomes 4.
					mBGRAccumulator[nBgr] = (int) System.Math.Round( mBGRAccumulator[nBgr] *
						dScaleFactor - dZeroLevel );
					// Values are clamped to the short range −32768 to 32767 because each one is
					// stored in the short Pixel array below.
					if ( mBGRAccumulator[nBgr] < -32768 )
					{
						mBGRAccumulator[nBgr] = -32768;
					}
					if ( mBGRAccumulator[nBgr] > 32767 )
					{
						mBGRAccumulator[nBgr] = 32767;
					}
				}
				// A new BackgroundFrame sized from the current frame replaces any earlier
				// reference held in mBackgroundFrame.
				this.mBackgroundFrame = new BackgroundFrame( video.Width, video.Height );
				this.mBackgroundFrame.Setting = new System.Collections.ArrayList( );
				int nSetting;
				// One empty SettingStruct is added per CameraProperty value, so the copy loop
				// below can address every setting by index.
				for ( nSetting = 0; nSetting < System.Enum.GetValues( typeof ( CameraProperty ) ).Length; nSetting ++ )
				{
					this.mBackgroundFrame.Setting.Add( new SettingStruct() );
				}
				// The new frame gets its own lock, and the writer lock, taken with a 1000 ms
				// timeout, is held while attributes, settings and pixels are filled in.
				this.mBackgroundFrame.Lock = new ReaderWriterLock();
				this.mBackgroundFrame.Lock.AcquireWriterLock( 1000 );

				// Set differing video attributes
				this.mBackgroundFrame.PixelWidth = video.PixelWidth;
				this.mBackgroundFrame.PixelHeight = video.PixelHeight;
				this.mBackgroundFrame.XOffCenter = video.XOffCenter;
				this.mBackgroundFrame.YOffCenter = video.YOffCenter;
				this.mBackgroundFrame.EnergyDensityMultiplier = video.EnergyDensityMultiplier;
				this.mBackgroundFrame.SerialNumber = video.SerialNumber;
				// Don't set total power here, it will be recalculated in background subtraction.
				System.DateTime timeStamp = video.TimeStamp;
				this.mBackgroundFrame.TimeStamp = timeStamp;

				// MemberwiseUpdate fills each slot from the matching entry of the frame's
				// settings. This relies on video.Setting having at least one entry per
				// CameraProperty value.
				for ( nSetting = 0; nSetting < System.Enum.GetValues( typeof ( CameraProperty ) ).Length;
					nSetting ++
				)
				{
					SettingStruct ss = (SettingStruct) ( this.mBackgroundFrame.Setting[ nSetting ] );
					SettingStruct ssc = (SettingStruct) ( video.Setting[ nSetting ] );
					ss.MemberwiseUpdate( ssc );
				}

				// This can't be rectangular because the individual rows differ through the RawBytesPerRow offset
				int nRow, nIndex, nBegin;
				// The first dimension of Pixel is treated as rows and the second as columns,
				// matching how nRow and nIndex are used.
				for ( nRow = 0; nRow < mBackgroundFrame.Pixel.GetLength( 0 ); nRow ++ )
				{
					// nBegin is the row's first accumulator index: the byte stride is divided by 2
					// for 16-bit data. With 648 bytes per row, row 2 of a 16-bit frame starts at
					// 648 × 2 / 2 = 648, and padding samples beyond the Pixel width are skipped.
					nBegin = video.RawBytesPerRow * nRow / ( ( video.RawPixel16 == (ushort*) 0 ) ? 1 : 2 );
					for ( nIndex = 0; nIndex < this.mBackgroundFrame.Pixel.GetLength( 1 ); nIndex ++ )
					{
						// The clamp above keeps every value within short range, so this cast never
						// changes a value.
						mBackgroundFrame.Pixel[ nRow, nIndex ] = (short) mBGRAccumulator[ nBegin + nIndex ];
					}
				}
				// The writer lock is released before the completion events are raised, so the
				// reference is complete and unlocked when listeners hear of it.
				this.mBackgroundFrame.Lock.ReleaseWriterLock();

				raise_AcquireBackgroundReferenceInProgress( this, new BooleanEventArgs( false ) );
				// The new reference is announced as compatible directly, without running
				// VideoFormatChangedChecks.
				raise_CompatibleBackgroundReferenceFrameAvailable( this, new BooleanEventArgs( true ) );
			}

			// The reader lock is released on every path that reaches here, including the restart
			// and completion paths.
			video.Lock.ReleaseReaderLock();
		}

		#endregion

		/// <summary>
		/// Does the camera have Input / Output ( 3 and 4 ) capability?
		/// </summary>
		/// <param name="pin">Pin number of DB9 pin, as in MIL camera connector.  4 Pins.</param>
		/// <returns>
		/// Return TRUE if capability is in place.
		/// </returns>		
		[return: MarshalAs(UnmanagedType.U1)]
		public virtual bool GetIO( int pin )
		{
			// Base cameras report no I/O on any pin; the U1 marshalling makes the bool cross
			// interop as a single byte.
			return false;
		}

		/// <summary>
		/// Put the I / O data, as from test, to the Input/Output result
		/// </summary>
		/// <param name="pin">Pin number of DB9 pin, as in MIL camera connector.  4 Pins.</param>
		/// <param name="value">Put value provided to the pin in question</param>
		public virtual void PutIO( int pin, [MarshalAs(UnmanagedType.U1)] bool value )
		{
		}

		/// <summary>
		/// Log camera information.
		/// </summary>
		public virtual void LogCameraInfo()
		{
		}

		#region Grabbing shared by the camera drivers
		/// <summary>
		/// Serial number given to the last frame NewFrame built.
		/// </summary>
		private int mFrameNumber;

		/// <summary>
		/// Init and the state the camera drivers start from: one SettingStruct per
		/// CameraProperty, the format mutex, empty ring buffer and discard pool, a ring of 50
		/// frames and unit scale factors.
		/// </summary>
		protected void InitGrabbing()
		{
			Init();
			mSetting = new ArrayList();
			for ( int i = 0; i < Enum.GetValues( typeof( CameraProperty ) ).Length; i++ )
			{
				mSetting.Add( new SettingStruct() );
			}
			mVideoFormatMutex = new Mutex();
			mRawFrame = new SortedList();
			mRawFrameDiscardPool = new SortedList();
			mRingBufferSize = 50;
			mXMagnification = 1.0;
			mYMagnification = 1.0;
			mEnergyDensityMultiplier = 1.0;
		}

		/// <summary>
		/// The panel that owns the camera, on whose thread OnCreationThread runs calls; null runs
		/// them on the caller's thread.
		/// </summary>
		protected virtual System.Windows.Forms.Control CreationThreadControl
		{
			get
			{
				return null;
			}
		}

		/// <summary>
		/// Runs the call on the panel's thread when it has one, else here.
		/// </summary>
		protected void OnCreationThread( System.Windows.Forms.MethodInvoker call )
		{
			System.Windows.Forms.Control control = CreationThreadControl;
			if ( control != null && control.IsHandleCreated && control.InvokeRequired )
			{
				control.BeginInvoke( call );
			}
			else
			{
				call();
			}
		}

		/// <summary>
		/// Bus event handler: a bus that became invalid means the camera is gone, so the stream
		/// is stopped.
		/// </summary>
		protected void OnBusEvent( object sender, BooleanEventArgs e )
		{
			if ( !e.Value && mStreaming )
			{
				ThreadPool.QueueUserWorkItem( delegate { Stop(); } );
			}
		}

		/// <summary>
		/// Starts the camera with startCamera and then the grab thread running GrabVideo, inside
		/// StartStopLock; Started follows.
		/// </summary>
		protected void StartGrabThread( System.Windows.Forms.MethodInvoker startCamera )
		{
			raise_StartStopLock( this, new BooleanEventArgs( true ) );
			try
			{
				startCamera();
				mStreaming = true;
				mAllowGrab = true;
				mGrabStart = new ThreadStart( GrabVideo );
				mGrabThread = new Thread( mGrabStart );
				mGrabThread.Name = "calvatraGrab";
				mGrabThread.IsBackground = true;
				mGrabThread.Start();
			}
			finally
			{
				raise_StartStopLock( this, new BooleanEventArgs( false ) );
			}
			raise_Started( this, EventArgs.Empty );
		}

		/// <summary>
		/// Ends the grab loop, waits for its thread and stops the camera with stopCamera, inside
		/// StartStopLock; Stopped follows.
		/// </summary>
		protected void StopGrabThread( System.Windows.Forms.MethodInvoker stopCamera )
		{
			raise_StartStopLock( this, new BooleanEventArgs( true ) );
			try
			{
				mStreaming = false;
				if ( mGrabThread != null && mGrabThread != Thread.CurrentThread )
				{
					mGrabThread.Join();
				}
				mGrabThread = null;
				stopCamera();
			}
			finally
			{
				raise_StartStopLock( this, new BooleanEventArgs( false ) );
			}
			raise_Stopped( this, EventArgs.Empty );
		}

		/// <summary>
		/// Body of the grab thread: GrabImage while streaming. triesAllowed failed grabs in a row
		/// raise AbnormalStop. In single shot the first frame ends the stream, stopping the camera
		/// with stopCamera.
		/// </summary>
		protected void GrabLoop( int triesAllowed, System.Windows.Forms.MethodInvoker stopCamera )
		{
			int failures = 0;
			while ( mStreaming )
			{
				try
				{
					GrabImage();
					failures = 0;
					if ( mSingleShot && mStreaming )
					{
						mStreaming = false;
						stopCamera();
						OnCreationThread( delegate { raise_Stopped( this, EventArgs.Empty ); } );
					}
				}
				catch ( Exception e )
				{
					if ( Globals.LogErrors && Globals.LogExceptions )
					{
						Globals.LogExceptionToErrorLog( e, this, "GrabVideo" );
					}
					if ( mStreaming && ++failures >= triesAllowed )
					{
						failures = 0;
						raise_AbnormalStop( this, EventArgs.Empty );
					}
				}
			}
		}

		/// <summary>
		/// Writes the camera's gain step for an automatic exposure step size through incr.
		/// </summary>
		protected unsafe delegate void GainIncrement( double* incr, AutoExposureStep step );

		/// <summary>
		/// One cycle of automatic exposure: keeps the brightest pixel between half and 95% of
		/// fullScale, shutter first, then gain, each by the step its controller has reached,
		/// larger while the direction holds. New values go to the camera through the indexer.
		/// </summary>
		protected unsafe void CycleAutoExposure( double fullScale, GainIncrement setGainIncr )
		{
			SettingStruct shutter = (SettingStruct)mSetting[(int)CameraProperty.Shutter];
			SettingStruct gain = (SettingStruct)mSetting[(int)CameraProperty.Gain];
			AutoExposureDirection direction;
			double incr;
			int next;

			if ( mInterruptAutomaticExposure || ( !shutter.Auto && !gain.Auto ) )
			{
				return;
			}
			int peak = PixelMaxValue();
			if ( peak < 0 )
			{
				return;
			}
			if ( peak >= fullScale * 0.95 )
			{
				direction = AutoExposureDirection.Down;
			}
			else if ( peak < fullScale * 0.5 )
			{
				direction = AutoExposureDirection.Up;
			}
			else
			{
				return;
			}
			mAutoExposureCount++;
			if ( shutter.Auto )
			{
				NextAutoExposStep( direction, ref mnPrevShutterDirection, ref mAutoExposShutterStep );
				SetShutterIncr( &incr, mAutoExposShutterStep );
				next = ( direction == AutoExposureDirection.Up ) ? (int)Math.Ceiling( shutter.Value * incr ) : (int)Math.Floor( shutter.Value / incr );
				next = Math.Max( shutter.Min, Math.Min( shutter.Max, next ) );
				if ( next != shutter.Value )
				{
					WriteAutoSetting( CameraProperty.Shutter, shutter, next );
					return;
				}
			}
			if ( gain.Auto )
			{
				NextAutoExposStep( direction, ref mnPrevGainDirection, ref mAutoExposGainStep );
				setGainIncr( &incr, mAutoExposGainStep );
				next = gain.Value;
				IncrementGainIndB( &next, ( direction == AutoExposureDirection.Up ) ? incr : -incr );
				next = Math.Max( gain.Min, Math.Min( gain.Max, next ) );
				if ( next != gain.Value )
				{
					WriteAutoSetting( CameraProperty.Gain, gain, next );
				}
			}
		}

		/// <summary>
		/// A larger step while the direction holds, a smaller one when it turns.
		/// </summary>
		private void NextAutoExposStep( AutoExposureDirection direction, ref AutoExposureDirection previous, ref AutoExposureStep step )
		{
			if ( direction == previous )
			{
				IncreaseAutoExposStep( ref step );
			}
			else
			{
				DecreaseAutoExposStep( ref step );
			}
			previous = direction;
		}

		private void WriteAutoSetting( CameraProperty index, SettingStruct setting, int value )
		{
			SettingStruct changed = (SettingStruct)setting.Clone();
			changed.Value = value;
			changed.Auto = true;
			this[index] = changed;
		}

		/// <summary>
		/// Copies the pixels of a grabbed image into a new frame carrying the source's scale and
		/// settings.
		/// </summary>
		protected unsafe SingleVideoFrame NewFrame( byte* data, int width, int height, int rowBytes, bool sixteenBit )
		{
			SingleVideoFrame frame = new SingleVideoFrame();
			int bytes = rowBytes * height;
			IntPtr pixels = Marshal.AllocHGlobal( bytes );
			Buffer.MemoryCopy( data, (void*)pixels, bytes, bytes );
			if ( sixteenBit )
			{
				frame.RawPixel16 = (ushort*)pixels;
			}
			else
			{
				frame.RawPixel8 = (byte*)pixels;
			}
			frame.Width = width;
			frame.Height = height;
			frame.RawBytesPerRow = rowBytes;
			frame.PixelWidth = mPixelWidth;
			frame.PixelHeight = mPixelHeight;
			frame.XMagnification = mXMagnification;
			frame.YMagnification = mYMagnification;
			frame.EnergyDensityMultiplier = mEnergyDensityMultiplier;
			frame.Background_Frame = mBackgroundFrame;
			frame.SerialNumber = ++mFrameNumber;
			frame.TimeStamp = DateTime.Now;
			frame.Setting = new ArrayList();
			foreach ( SettingStruct s in mSetting )
			{
				frame.Setting.Add( s.Clone() );
			}
			frame.ShutterTime = ( (SettingStruct)mSetting[(int)CameraProperty.Shutter] ).Physical;
			frame.Gain_dB = ( (SettingStruct)mSetting[(int)CameraProperty.Gain] ).Physical;
			return frame;
		}

		/// <summary>
		/// Makes a new frame the current raw frame and passes it on. Frames beyond the ring buffer
		/// size go to the discard pool, whose oldest are freed once no reader holds them.
		/// </summary>
		protected void FrameArrived( SingleVideoFrame frame )
		{
			lock ( mRawFrame.SyncRoot )
			{
				mRawFrame.Add( frame.SerialNumber, frame );
				while ( mRawFrame.Count > Math.Max( mRingBufferSize, 2 ) )
				{
					SingleVideoFrame old = (SingleVideoFrame)mRawFrame.GetByIndex( 0 );
					mRawFrame.RemoveAt( 0 );
					mRawFrameDiscardPool.Add( old.SerialNumber, old );
				}
				while ( mRawFrameDiscardPool.Count > 4 )
				{
					SingleVideoFrame old = (SingleVideoFrame)mRawFrameDiscardPool.GetByIndex( 0 );
					mRawFrameDiscardPool.RemoveAt( 0 );
					old.Lock.AcquireWriterLock( 1000 );
					old.DeleteUnmanagedHeap();
					old.Lock.ReleaseWriterLock();
				}
			}
			mCurrentRawVideoFrame = frame;
			if ( mBGRFlag )
			{
				AcquireBackgroundReferenceCycle();
			}
			CycleAutoExposure();
			if ( mAveragingMethod == AveragingMethods.Averaging && mAveragingReset != null )
			{
				// the averaging thread raises ImageReady when its block is complete
				TriggerTheAveragingCycle();
			}
			else
			{
				TriggerSNRCycle();
				OnCreationThread( delegate { raise_ImageReady( this, EventArgs.Empty ); } );
			}
		}
		#endregion
	}
}
