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
			InitGrabbing();
			mControlCreationThread = controlCreationThread;
			mGrabTriesAllowed = 5;
			mDescription = "BeamStarUSB";
			mExternalTriggerAvailable = true;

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

		protected unsafe override void CycleAutoExposure()
		{
			// two-byte pixels carry the value left-aligned in 16 bits
			CycleAutoExposure((mBytesPerPixel == 2) ? 65535.0 : 255.0, SetGainIncr);
		}

		public unsafe override void Start()
		{
			if (mStreaming)
			{
				return;
			}
			StartGrabThread(delegate
			{
				if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
				{
					Globals.LogFunctionCallToErrorLog("bsusbcaptureStart", this, "Start");
				}
				Check(Module.bsusbcaptureStart(*mContext), "Start");
			});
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
			StopGrabThread(delegate { Check(Module.bsusbcaptureStop(*mContext), "Stop"); });
		}

		protected unsafe override void GrabVideo()
		{
			GrabLoop(mGrabTriesAllowed, delegate { Module.bsusbcaptureStop(*mContext); });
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

		protected override Control CreationThreadControl
		{
			get
			{
				return mControlCreationThread;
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
