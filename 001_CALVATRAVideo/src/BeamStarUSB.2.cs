/*
 * The rest of BeamStarUSB: finding cameras on the bus, opening one by serial number, its format,
 * frame-rate and setting lists, and the grab loop. A format is started with
 * bsusbcaptureStartCustomImage, whose mode is the pixel format taken from the format key:
 * (key - 1) % 3 gives 0 for 8-bit, 1 for 12-bit and 2 for 12 bits padded to 16. Start runs GrabVideo
 * on its own thread; each grabbed image is copied into a SingleVideoFrame that joins the ring
 * buffer mRawFrame, and listeners hear of it through ImageReady on the panel's thread. The native
 * structs and the C++ runtime hooks the other file names are declared here too.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using CALVATRA;
using CALVATRA.Video;

namespace BeamStarUSBBase
{
	/// <summary>
	/// Image block filled by bsusbcaptureGrabImage. Pack 4 puts Data at byte offset 20, where
	/// Close finds it.
	/// </summary>
	[StructLayout(LayoutKind.Sequential, Pack = 4)]
	public unsafe struct BSUSBCaptureImage
	{
		public uint Width;

		public uint Height;

		public uint RowBytes;

		/// <summary>
		/// The mode the capture was started with: 0 one byte per pixel, otherwise two.
		/// </summary>
		public uint PixelFormat;

		public uint FrameNumber;

		public byte* Data;
	}

	/// <summary>
	/// Camera description returned by GetCameraInfo and GetContextCameraInfo.
	/// </summary>
	[StructLayout(LayoutKind.Sequential)]
	public struct BSUSBCaptureInfo
	{
		public uint SerialNumber;

		public int Model;

		public uint SensorWidth;

		public uint SensorHeight;

		public uint MaxPixelBits;
	}
}

/// <summary>
/// Native module handle type of DllMain.
/// </summary>
internal struct HINSTANCE__
{
	public int unused;
}

internal partial class Module
{
	/// <summary>
	/// The C++ runtime needs no start-up or shutdown of its own here.
	/// </summary>
	internal static void __crt_dll_initialize()
	{
	}

	internal static void __crt_dll_terminate()
	{
	}
}

namespace CALVATRA.Video
{
	public partial class BeamStarUSB
	{
		/// <summary>
		/// Serial numbers of the cameras open in this process, reported as running by
		/// EnumerateCameras.
		/// </summary>
		private static readonly ArrayList sOpenSerials = new ArrayList();

		private static readonly double[] sFrameRates = new double[] { 30.0, 15.0, 7.5, 3.75 };

		private uint mSensorWidth;

		private uint mSensorHeight;

		private int mFrameNumber;

		/// <summary>
		/// Lists the cameras on the bus, keyed by serial number (UInteger) with a CameraInfo value.
		/// </summary>
		public unsafe static SortedList EnumerateCameras()
		{
			SortedList list = new SortedList();
			uint count = 0;
			int status = Module.bsusbcaptureBusCameraCount(&count);
			if (status != 0)
			{
				throw Fail(status, null, "EnumerateCameras");
			}
			for (int i = 0; i < count; i++)
			{
				uint sn = 0;
				int model = 0;
				if (Module.GetCameraInfo(i, &sn, &model) == null)
				{
					continue;
				}
				CameraInfo info = new CameraInfo();
				info.CppCameraClass = typeof(CALVATRA.Video.BeamStarUSB);
				info.Model = ((CameraModel)model).ToString();
				info.SerialNumber = sn.ToString();
				lock (sOpenSerials)
				{
					info.IsRunning = sOpenSerials.Contains(sn);
				}
				list.Add(sn, info);
			}
			return list;
		}

		/// <summary>
		/// Opens the camera with this serial number. The control is the panel that owns the camera;
		/// events raised by the grab thread are handed to its thread.
		/// </summary>
		public unsafe BeamStarUSB(uint serialNumber, Control controlCreationThread)
		{
			Init();
			mControlCreationThread = controlCreationThread;
			mVideoFormatMutex = new Mutex();
			mRawFrame = new SortedList();
			mRawFrameDiscardPool = new SortedList();
			mRingBufferSize = 50;
			mGrabTriesAllowed = 5;
			mXMagnification = 1.0;
			mYMagnification = 1.0;
			mEnergyDensityMultiplier = 1.0;
			mDescription = "BeamStarUSB";
			mExternalTriggerAvailable = false;

			uint count = 0;
			Check(Module.bsusbcaptureBusCameraCount(&count), "BeamStarUSB");
			int model = -1;
			for (int i = 0; i < count && model < 0; i++)
			{
				uint sn = 0;
				int m = 0;
				if (Module.GetCameraInfo(i, &sn, &m) != null && sn == serialNumber)
				{
					model = m;
				}
			}
			if (model < 0)
			{
				throw Fail(-1, this, "BeamStarUSB", "Camera " + serialNumber.ToString() + " not found");
			}
			mSerialNumber = serialNumber;
			mModel = (CameraModel)model;

			mContext = (void**)Module.@new((uint)sizeof(void*));
			Check(Module.bsusbcaptureCreateContext(mContext), "BeamStarUSB");
			Check(Module.bsusbcaptureInitialize(*mContext, 0u), "BeamStarUSB");
			int result = 0;
			BeamStarUSBBase.BSUSBCaptureInfo* info = Module.GetContextCameraInfo(*mContext, &result);
			Check(result, "BeamStarUSB");
			mSensorWidth = info->SensorWidth;
			mSensorHeight = info->SensorHeight;
			Check(Module.bsusbcaptureSetGrabTimeout(*mContext, mGrabTimeout), "BeamStarUSB");
			double pixelWidth = 0.0;
			double pixelHeight = 0.0;
			Check(Module.bsusbcaptureGetCameraPixelSize(*mContext, &pixelWidth, &pixelHeight), "BeamStarUSB");
			// micrometres from the camera, millimetres in the frames
			mPixelWidth = pixelWidth * 0.001;
			mPixelHeight = pixelHeight * 0.001;
			mImage = (BeamStarUSBBase.BSUSBCaptureImage*)Module.@new((uint)sizeof(BeamStarUSBBase.BSUSBCaptureImage));

			EnumerateVideoFormats();
			EnumerateFrameRates();
			mNumberOfBits = 8;
			mEnumVideoFormat = ((VideoFormatStruct)mVideoFormatParameterList.GetByIndex(0)).Key8Bit;
			mEnumFrameRate = 0;
			mFrameRate = sFrameRates[0];
			ApplyVideoFormat();
			ReadSettings();

			mHBusEvent = new BooleanEventHandler(OnBusEvent);
			CALVATRA.Video.BeamStarUSB.BusEventBusValid += mHBusEvent;
			AbnormalStop += new EventHandler(HandleAbnormalStop);
			lock (sOpenSerials)
			{
				sOpenSerials.Add(serialNumber);
			}
		}

		private static CameraException Fail(int status, object sender, string function, string message = null)
		{
			if (message == null)
			{
				message = Module.bsusbcaptureErrorToString(status);
			}
			if (CALVATRA.Globals.LogErrors)
			{
				Globals.LogFunctionReturnToErrorLog(function, message, sender == null ? typeof(CALVATRA.Video.BeamStarUSB) : sender, function);
			}
			CameraException eCamera = new CameraException(message);
			eCamera.Source = "Class BeamStarUSB, Function " + function;
			eCamera.senderClass = typeof(CALVATRA.Video.BeamStarUSB);
			eCamera.sender = sender;
			return eCamera;
		}

		/// <summary>
		/// Throws a CameraException with the library's text for a nonzero status.
		/// </summary>
		private void Check(int status, string function)
		{
			if (status != 0)
			{
				throw Fail(status, this, function);
			}
		}

		/// <summary>
		/// Full sensor, then windows of a half and a quarter of it centred on the sensor, as far as
		/// the camera supports them. Keys 1, 2, 3 are the first format's 8-, 12- and 16-bit keys,
		/// 4, 5, 6 the second's and so on.
		/// </summary>
		protected unsafe override SortedList EnumerateVideoFormats()
		{
			if (mVideoFormatParameterList != null)
			{
				return mVideoFormatList;
			}
			mVideoFormatParameterList = new SortedList();
			mVideoFormatList = new SortedList();
			for (uint divisor = 1; divisor <= 4; divisor *= 2)
			{
				uint width = mSensorWidth / divisor & ~1u;
				uint height = mSensorHeight / divisor;
				bool supported = false;
				Check(Module.bsusbcaptureCheckVideoMode(*mContext, (int)width, (int)height, &supported), "EnumerateVideoFormats");
				if (!supported)
				{
					continue;
				}
				int n = mVideoFormatParameterList.Count;
				VideoFormatStruct format = (divisor == 1)
					? new VideoFormatStruct(3 * n + 1, 3 * n + 2, 3 * n + 3)
					: new VideoFormatStruct(3 * n + 1, 3 * n + 2, 3 * n + 3, true, 0u, (mSensorWidth - width) / 2, (mSensorHeight - height) / 2, width, height);
				mVideoFormatParameterList.Add(n, format);
				mVideoFormatList.Add(n, width.ToString() + " x " + height.ToString());
			}
			return mVideoFormatList;
		}

		protected override SortedList EnumerateFrameRates()
		{
			if (mFrameRateList == null)
			{
				mFrameRateList = new SortedList();
				for (int i = 0; i < sFrameRates.Length; i++)
				{
					mFrameRateList.Add(i, sFrameRates[i].ToString() + " fps");
				}
			}
			return mFrameRateList;
		}

		private VideoFormatStruct CurrentVideoFormat()
		{
			return (VideoFormatStruct)mVideoFormatParameterList[VideoFormatKey];
		}

		/// <summary>
		/// Selects the format with this list key at the current bit depth.
		/// </summary>
		private void SetVideoFormatKey(object value)
		{
			VideoFormatStruct format = (VideoFormatStruct)mVideoFormatParameterList[Convert.ToInt32(value)];
			int key = (mNumberOfBits == -12) ? format.Key16Bit : ((mNumberOfBits == 12) ? format.Key12Bit : format.Key8Bit);
			if (key != mEnumVideoFormat)
			{
				mEnumVideoFormat = key;
				NewVideoFormat();
			}
		}

		private void SetFrameRateKey(object value)
		{
			int key = Convert.ToInt32(value);
			if (key != mEnumFrameRate && key >= 0 && key < sFrameRates.Length)
			{
				mEnumFrameRate = key;
				mFrameRate = sFrameRates[key];
				ReconfigureCapture();
				base.raise_FrameRateChanged(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Sends the current format and frame rate to the camera and sizes the source from them.
		/// </summary>
		private unsafe void ApplyVideoFormat()
		{
			VideoFormatStruct format = CurrentVideoFormat();
			int pixelFormat = (mEnumVideoFormat - 1) % 3;
			mCustom = format.Custom;
			mImagePosLeft = format.Custom ? format.ImagePosLeft : 0u;
			mImagePosTop = format.Custom ? format.ImagePosTop : 0u;
			uint width = format.Custom ? format.Width : mSensorWidth;
			uint height = format.Custom ? format.Height : mSensorHeight;
			if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
			{
				Globals.LogFunctionCallToErrorLog("bsusbcaptureStartCustomImage", this, "ApplyVideoFormat");
			}
			Check(Module.bsusbcaptureStartCustomImage(*mContext, mImagePosLeft, mImagePosTop, width, height, (uint)pixelFormat, (float)mFrameRate), "ApplyVideoFormat");
			mWidth = (int)width;
			mHeight = (int)height;
			mBytesPerPixel = (pixelFormat == 0) ? 1 : 2;
			mNumberOfGreyLevels = (pixelFormat == 0) ? 256 : ((pixelFormat == 1) ? 4096 : 65536);
		}

		/// <summary>
		/// Applies format and rate, stopping and restarting the stream around the change; the grab
		/// thread is kept out by mVideoFormatMutex.
		/// </summary>
		private unsafe void ReconfigureCapture()
		{
			mVideoFormatMutex.WaitOne();
			try
			{
				if (mStreaming)
				{
					Check(Module.bsusbcaptureStop(*mContext), "ReconfigureCapture");
				}
				ApplyVideoFormat();
				if (mStreaming)
				{
					Check(Module.bsusbcaptureStart(*mContext), "ReconfigureCapture");
				}
			}
			finally
			{
				mVideoFormatMutex.ReleaseMutex();
			}
		}

		/// <summary>
		/// Applies mEnumVideoFormat after a format or bit-depth change and tells listeners.
		/// </summary>
		private void NewVideoFormat()
		{
			ReconfigureCapture();
			// the physical dark level depends on the bytes per pixel
			ReadSettings();
			base.VideoFormatChangedChecks();
			base.raise_VideoFormatChanged(this, EventArgs.Empty);
		}

		/// <summary>
		/// With the external trigger on, sends the triggered-capture area, gain, shutter and rate.
		/// </summary>
		private unsafe void NewTrigger()
		{
			if (mContext == null || !mExternalTrigger)
			{
				return;
			}
			Check(Module.bsusbcaptureSetCameraTrigger(*mContext, mImagePosLeft, mImagePosTop, (uint)mWidth, (uint)mHeight, ((SettingStruct)mSetting[(int)CameraProperty.Gain]).Value, ((SettingStruct)mSetting[(int)CameraProperty.Shutter]).Value, (uint)mFrameRate), "NewTrigger");
		}

		/// <summary>
		/// Reads one setting from the camera into mSetting, with its physical value.
		/// </summary>
		private unsafe void ReadSetting(CameraProperty index)
		{
			SettingStruct s = (SettingStruct)mSetting[(int)index];
			int value = 0, min = 0, max = 0, step = 0;
			bool automatic = false, autoSupported = false;
			if (index == CameraProperty.DarkLevel)
			{
				Check(Module.bsusbcaptureGetCameraBrightnessRange(*mContext, &min, &max, &step, &autoSupported), "ReadSetting");
				Check(Module.bsusbcaptureGetCameraBrightness(*mContext, &value, &automatic), "ReadSetting");
				s.Physical = GetDarkLevelLevel(value);
			}
			else if (index == CameraProperty.Gain)
			{
				Check(Module.bsusbcaptureGetCameraGainRange(*mContext, &min, &max, &step, &autoSupported), "ReadSetting");
				Check(Module.bsusbcaptureGetCameraGain(*mContext, &value, &automatic), "ReadSetting");
				s.Physical = GetGain_dB(value);
			}
			else if (index == CameraProperty.Shutter)
			{
				Check(Module.bsusbcaptureGetCameraShutterRange(*mContext, &min, &max, &step, &autoSupported), "ReadSetting");
				Check(Module.bsusbcaptureGetCameraShutter(*mContext, &value, &automatic), "ReadSetting");
				s.Physical = GetShutterDuration(value);
			}
			else
			{
				return;
			}
			s.Value = value;
			s.Min = min;
			s.Max = max;
			s.Auto = automatic;
		}

		private void ReadSettings()
		{
			if (mSetting == null)
			{
				mSetting = new ArrayList();
				for (int i = 0; i < Enum.GetValues(typeof(CameraProperty)).Length; i++)
				{
					mSetting.Add(new SettingStruct());
				}
			}
			ReadSetting(CameraProperty.DarkLevel);
			ReadSetting(CameraProperty.Gain);
			ReadSetting(CameraProperty.Shutter);
		}

		/// <summary>
		/// The setter sends value and auto flag to the camera, reads the setting back and raises
		/// SettingChanged.
		/// </summary>
		public override SettingStruct this[CameraProperty index]
		{
			get
			{
				return (SettingStruct)((SettingStruct)mSetting[(int)index]).Clone();
			}
			set
			{
				WriteSetting(index, value.Value, value.Auto);
			}
		}

		private unsafe void WriteSetting(CameraProperty index, int value, bool automatic)
		{
			if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
			{
				Globals.LogFunctionCallToErrorLog("bsusbcaptureSetCamera" + index.ToString(), this, "WriteSetting");
			}
			if (index == CameraProperty.DarkLevel)
			{
				Check(Module.bsusbcaptureSetCameraBrightness(*mContext, value, automatic), "WriteSetting");
			}
			else if (index == CameraProperty.Gain)
			{
				Check(Module.bsusbcaptureSetCameraGain(*mContext, value, automatic), "WriteSetting");
			}
			else if (index == CameraProperty.Shutter)
			{
				Check(Module.bsusbcaptureSetCameraShutter(*mContext, value, automatic), "WriteSetting");
			}
			else
			{
				SettingStruct s = (SettingStruct)mSetting[(int)index];
				s.Value = value;
				s.Auto = automatic;
			}
			ReadSetting(index);
			OnCreationThread(delegate { raise_SettingChanged(this, new CameraPropertyEventArgs(index)); });
		}

		/// <summary>
		/// Keeps the brightest pixel between half and 95% of full scale: shutter first, then gain,
		/// each by the step the controller has reached, larger while the direction holds.
		/// </summary>
		protected unsafe override void CycleAutoExposure()
		{
			SettingStruct shutter = (SettingStruct)mSetting[(int)CameraProperty.Shutter];
			SettingStruct gain = (SettingStruct)mSetting[(int)CameraProperty.Gain];
			if (mInterruptAutomaticExposure || (!shutter.Auto && !gain.Auto))
			{
				return;
			}
			int peak = PixelMaxValue();
			// two-byte pixels carry the value left-aligned in 16 bits
			double full = (mBytesPerPixel == 2) ? 65535.0 : 255.0;
			AutoExposureDirection direction;
			if (peak < 0)
			{
				return;
			}
			if (peak >= full * 0.95)
			{
				direction = AutoExposureDirection.Down;
			}
			else if (peak < full * 0.5)
			{
				direction = AutoExposureDirection.Up;
			}
			else
			{
				return;
			}
			mAutoExposureCount++;
			if (shutter.Auto)
			{
				if (direction == mnPrevShutterDirection)
				{
					IncreaseAutoExposStep(ref mAutoExposShutterStep);
				}
				else
				{
					DecreaseAutoExposStep(ref mAutoExposShutterStep);
				}
				mnPrevShutterDirection = direction;
				double incr;
				SetShutterIncr(&incr, mAutoExposShutterStep);
				int next = (direction == AutoExposureDirection.Up) ? (int)Math.Ceiling(shutter.Value * incr) : (int)Math.Floor(shutter.Value / incr);
				next = Math.Max(shutter.Min, Math.Min(shutter.Max, next));
				if (next != shutter.Value)
				{
					WriteSetting(CameraProperty.Shutter, next, true);
					return;
				}
			}
			if (gain.Auto)
			{
				if (direction == mnPrevGainDirection)
				{
					IncreaseAutoExposStep(ref mAutoExposGainStep);
				}
				else
				{
					DecreaseAutoExposStep(ref mAutoExposGainStep);
				}
				mnPrevGainDirection = direction;
				double incr;
				SetGainIncr(&incr, mAutoExposGainStep);
				int next = gain.Value;
				IncrementGainIndB(&next, (direction == AutoExposureDirection.Up) ? incr : -incr);
				next = Math.Max(gain.Min, Math.Min(gain.Max, next));
				if (next != gain.Value)
				{
					WriteSetting(CameraProperty.Gain, next, true);
				}
			}
		}

		public unsafe override void Start()
		{
			if (mStreaming)
			{
				return;
			}
			base.raise_StartStopLock(this, new BooleanEventArgs(true));
			try
			{
				if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
				{
					Globals.LogFunctionCallToErrorLog("bsusbcaptureStart", this, "Start");
				}
				Check(Module.bsusbcaptureStart(*mContext), "Start");
				mStreaming = true;
				mAllowGrab = true;
				mGrabStart = new ThreadStart(GrabVideo);
				mGrabThread = new Thread(mGrabStart);
				mGrabThread.Name = "calvatraGrab";
				mGrabThread.IsBackground = true;
				mGrabThread.Start();
			}
			finally
			{
				base.raise_StartStopLock(this, new BooleanEventArgs(false));
			}
			base.raise_Started(this, EventArgs.Empty);
		}

		/// <summary>
		/// Ends the grab loop, waits for its thread and stops the camera.
		/// </summary>
		public unsafe override void Stop()
		{
			if (!mStreaming)
			{
				return;
			}
			base.raise_StartStopLock(this, new BooleanEventArgs(true));
			try
			{
				mStreaming = false;
				if (mGrabThread != null && mGrabThread != Thread.CurrentThread)
				{
					mGrabThread.Join();
				}
				mGrabThread = null;
				Check(Module.bsusbcaptureStop(*mContext), "Stop");
			}
			finally
			{
				base.raise_StartStopLock(this, new BooleanEventArgs(false));
			}
			base.raise_Stopped(this, EventArgs.Empty);
		}

		/// <summary>
		/// Grab thread: mGrabTriesAllowed failed grabs in a row raise AbnormalStop. In single shot
		/// the first frame ends the stream.
		/// </summary>
		protected unsafe override void GrabVideo()
		{
			int failures = 0;
			while (mStreaming)
			{
				try
				{
					GrabImage();
					failures = 0;
					if (mSingleShot && mStreaming)
					{
						mStreaming = false;
						Module.bsusbcaptureStop(*mContext);
						OnCreationThread(delegate { raise_Stopped(this, EventArgs.Empty); });
					}
				}
				catch (Exception e)
				{
					if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
					{
						CALVATRA.Globals.LogExceptionToErrorLog(e, this, "GrabVideo");
					}
					if (mStreaming && ++failures >= mGrabTriesAllowed)
					{
						failures = 0;
						base.raise_AbnormalStop(this, EventArgs.Empty);
					}
				}
			}
		}

		/// <summary>
		/// Grabs one image and adds it to the ring buffer as the current raw frame.
		/// </summary>
		protected unsafe override void GrabImage()
		{
			SingleVideoFrame frame;
			mVideoFormatMutex.WaitOne();
			try
			{
				int status = Module.bsusbcaptureGrabImage(*mContext, mImage);
				if (status != 0)
				{
					throw Fail(status, this, "GrabImage");
				}
				frame = NewFrame(mImage->Data, (int)mImage->Width, (int)mImage->Height, (int)mImage->RowBytes, mImage->PixelFormat != 0);
			}
			finally
			{
				mVideoFormatMutex.ReleaseMutex();
			}
			FrameArrived(frame);
		}

		/// <summary>
		/// Copies the pixels into a new frame carrying the source's scale and settings.
		/// </summary>
		private unsafe SingleVideoFrame NewFrame(byte* data, int width, int height, int rowBytes, bool sixteenBit)
		{
			SingleVideoFrame frame = new SingleVideoFrame();
			int bytes = rowBytes * height;
			IntPtr pixels = Marshal.AllocHGlobal(bytes);
			Buffer.MemoryCopy(data, (void*)pixels, bytes, bytes);
			if (sixteenBit)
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
			foreach (SettingStruct s in mSetting)
			{
				frame.Setting.Add(s.Clone());
			}
			frame.ShutterTime = ((SettingStruct)mSetting[(int)CameraProperty.Shutter]).Physical;
			frame.Gain_dB = ((SettingStruct)mSetting[(int)CameraProperty.Gain]).Physical;
			return frame;
		}

		/// <summary>
		/// Frames beyond the ring buffer size go to the discard pool, whose oldest are freed once
		/// no reader holds them.
		/// </summary>
		private void FrameArrived(SingleVideoFrame frame)
		{
			lock (mRawFrame.SyncRoot)
			{
				mRawFrame.Add(frame.SerialNumber, frame);
				while (mRawFrame.Count > Math.Max(mRingBufferSize, 2))
				{
					SingleVideoFrame old = (SingleVideoFrame)mRawFrame.GetByIndex(0);
					mRawFrame.RemoveAt(0);
					mRawFrameDiscardPool.Add(old.SerialNumber, old);
				}
				while (mRawFrameDiscardPool.Count > 4)
				{
					SingleVideoFrame old = (SingleVideoFrame)mRawFrameDiscardPool.GetByIndex(0);
					mRawFrameDiscardPool.RemoveAt(0);
					old.Lock.AcquireWriterLock(1000);
					old.DeleteUnmanagedHeap();
					old.Lock.ReleaseWriterLock();
				}
			}
			mCurrentRawVideoFrame = frame;
			if (mBGRFlag)
			{
				AcquireBackgroundReferenceCycle();
			}
			CycleAutoExposure();
			if (mAveragingMethod == AveragingMethods.Averaging && mAveragingReset != null)
			{
				// the averaging thread raises ImageReady when its block is complete
				TriggerTheAveragingCycle();
			}
			else
			{
				TriggerSNRCycle();
				OnCreationThread(delegate { raise_ImageReady(this, EventArgs.Empty); });
			}
		}

		/// <summary>
		/// Runs the call on the panel's thread when it has one, else here.
		/// </summary>
		private void OnCreationThread(MethodInvoker call)
		{
			Control control = mControlCreationThread;
			if (control != null && control.IsHandleCreated && control.InvokeRequired)
			{
				control.BeginInvoke(call);
			}
			else
			{
				call();
			}
		}

		/// <summary>
		/// Restarts the camera's stream after a run of failed grabs; the grab loop keeps going.
		/// </summary>
		private unsafe void TryStopStart()
		{
			if (!mStreaming || mContext == null)
			{
				return;
			}
			int status = Module.bsusbcaptureStop(*mContext);
			if (status == 0)
			{
				status = Module.bsusbcaptureStart(*mContext);
			}
			if (status != 0 && CALVATRA.Globals.LogErrors)
			{
				Globals.LogFunctionReturnToErrorLog("bsusbcaptureStart", Module.bsusbcaptureErrorToString(status), this, "TryStopStart");
			}
		}

		/// <summary>
		/// A bus that became invalid means the camera is gone: the stream is stopped.
		/// </summary>
		private void OnBusEvent(object sender, BooleanEventArgs e)
		{
			if (!e.Value && mStreaming)
			{
				ThreadPool.QueueUserWorkItem(delegate { Stop(); });
			}
		}

		/// <summary>
		/// Ends the native context; Close frees its slot afterwards.
		/// </summary>
		private unsafe void DestroyContext()
		{
			if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
			{
				Globals.LogFunctionCallToErrorLog("bsusbcaptureDestroyContext", this, "DestroyContext");
			}
			int status = Module.bsusbcaptureDestroyContext(*mContext);
			if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
			{
				Globals.LogFunctionReturnToErrorLog("bsusbcaptureDestroyContext", Module.bsusbcaptureErrorToString(status), this, "DestroyContext");
			}
			lock (sOpenSerials)
			{
				sOpenSerials.Remove(mSerialNumber);
			}
		}
	}
}
