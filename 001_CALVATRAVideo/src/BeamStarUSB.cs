/*
 * Adapts the native capture library to the host's Camera abstraction: it picks video formats by
 * bit depth, converts between raw settings and physical units, and pushes trigger option changes
 * to the camera. Every format query scans mVideoFormatParameterList for the entry whose 8-, 12- or
 * 16-bit key equals mEnumVideoFormat, so that one field identifies both the format and the depth.
 * Gain and shutter conversions go through the native context held in mContext, which must exist
 * before they are called and is freed by Close. Bus changes arrive through a static event shared
 * by all instances, and Close unsubscribes from it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualC;
using CALVATRA;
using CALVATRA.Video;

namespace CALVATRA.Video;

[Serializable]
public partial class BeamStarUSB : Camera
{
	/// <summary>
	/// One selectable format with a key per bit depth; a negative key marks that depth as
	/// unavailable, which the availability properties test. The mode, position and size fields
	/// describe a custom image area.
	/// </summary>
	[MiscellaneousBits(1)]
	private class VideoFormatStruct
	{
		public int Key8Bit;

		public int Key12Bit;

		public int Key16Bit;

		public bool Custom;

		public uint Mode;

		public uint ImagePosLeft;

		public uint ImagePosTop;

		public uint Width;

		public uint Height;

		public VideoFormatStruct(int key8Bit, int key12Bit, int key16Bit, [MarshalAs(UnmanagedType.U1)] bool custom, uint mode, uint imagePosLeft, uint imagePosTop, uint width, uint height)
		{
			this.Key8Bit = key8Bit;
			this.Key12Bit = key12Bit;
			this.Key16Bit = key16Bit;
			this.Custom = custom;
			this.Mode = mode;
			this.ImagePosLeft = imagePosLeft;
			this.ImagePosTop = imagePosTop;
			this.Width = width;
			this.Height = height;
		}

		/// <summary>
		/// Non-custom form: Custom is false, and the mode, position and size keep their default of
		/// zero.
		/// </summary>
		public VideoFormatStruct(int key8Bit, int key12Bit, int key16Bit)
		{
			this.Key8Bit = key8Bit;
			this.Key12Bit = key12Bit;
			this.Key16Bit = key16Bit;
			this.Custom = false;
		}
	}

	/// <summary>
	/// Static, so one bus notification reaches every instance that has subscribed.
	/// </summary>
	private static BooleanEventHandler mBusEventBusValid;

	private const int mGrabTimeout = 750;

	private int mGrabTriesAllowed;

	/// <summary>
	/// Handler this instance added to BusEventBusValid; Close removes it so the static event stops
	/// holding on to the instance.
	/// </summary>
	private BooleanEventHandler mHBusEvent;

	/// <summary>
	/// Slot holding the native context. Calls pass *mContext, so it must be non-null when they run,
	/// and Close deletes it and sets it to null.
	/// </summary>
	private unsafe void** mContext;

	/// <summary>
	/// Current format key, compared against all three keys of each list entry.
	/// </summary>
	private int mEnumVideoFormat;

	private uint mImagePosLeft;

	private uint mImagePosTop;

	private bool mCustom;

	private int mEnumFrameRate;

	private bool mValidTriggerCircuit;

	private bool mTriggerCommunicationActive;

	private bool mContinueTriggerPeriodCycle;

	private Control mControlCreationThread;

	/// <summary>
	/// Native image block released in Close, together with the pointer it holds 20 bytes in.
	/// </summary>
	private unsafe BeamStarUSBBase.BSUSBCaptureImage* mImage;

	private static event BooleanEventHandler BusEventBusValid
	{
		// Synchronized on a static accessor locks on the type, so add, remove and raise never run
		// at the same time.
		[MethodImpl(MethodImplOptions.Synchronized)]
		add
		{
			CALVATRA.Video.BeamStarUSB.mBusEventBusValid = (BooleanEventHandler)Delegate.Combine(CALVATRA.Video.BeamStarUSB.mBusEventBusValid, value);
		}
		[MethodImpl(MethodImplOptions.Synchronized)]
		remove
		{
			CALVATRA.Video.BeamStarUSB.mBusEventBusValid = (BooleanEventHandler)Delegate.Remove(CALVATRA.Video.BeamStarUSB.mBusEventBusValid, value);
		}
	}

	[MethodImpl(MethodImplOptions.Synchronized)]
	private static void raise_BusEventBusValid(object sender, BooleanEventArgs e)
	{
		if (CALVATRA.Video.BeamStarUSB.mBusEventBusValid != null)
		{
			CALVATRA.Video.BeamStarUSB.mBusEventBusValid(sender, e);
		}
	}

	public static void BusEventCallback(int message)
	{
		// Any nonzero message means the bus is valid: 0 raises false, and 3 raises true.
		int num = ((message == 0) ? 0 : 1);
		CALVATRA.Video.BeamStarUSB.raise_BusEventBusValid(null, new BooleanEventArgs(num != 0));
	}

	/// <summary>
	/// Runs once before the type is first used and records the native library version in the error
	/// log when logging is on.
	/// </summary>
	static BeamStarUSB()
	{
		if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
		{
			Globals.LogFunctionCallToErrorLog("bsusbcaptureGetLibraryVersion", typeof(CALVATRA.Video.BeamStarUSB), "BeamStarUSB");
		}
		int num = Module.bsusbcaptureGetLibraryVersion();
		if (CALVATRA.Globals.LogErrors)
		{
			if (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls)
			{
				Globals.LogFunctionReturnToErrorLog("bsusbcaptureGetLibraryVersion", num.ToString(), typeof(CALVATRA.Video.BeamStarUSB), "BeamStarUSB");
			}
			if (CALVATRA.Globals.LogErrors)
			{
				CALVATRA.Globals.ErrorLogStream.WriteLine("BSUSBAPI LibraryVersion: " + num.ToString());
			}
		}
	}

	public unsafe override void Close()
	{
		// Listeners hear ShuttingDown before anything is torn down, and streaming is stopped
		// before the context goes away.
		base.raise_ShuttingDown(this, EventArgs.Empty);
		if (base.mStreaming)
		{
			Stop();
		}
		if (mContext != null)
		{
			// DestroyContext runs while mContext still points at the slot, and only then is the
			// slot deleted. Setting it to null lets a second Close skip this block.
			DestroyContext();
			Module.delete((void*)mContext);
			mContext = null;
		}
		if (mImage != null)
		{
			// The pointer stored 20 bytes into the image block is freed first, since deleting the
			// block would lose it.
			if (*(uint**)((IntPtr)mImage + 20) != null)
			{
				Module.delete(*(uint**)((IntPtr)mImage + 20));
			}
			Module.delete((void*)mImage);
			mImage = null;
		}
		CALVATRA.Video.BeamStarUSB.BusEventBusValid -= mHBusEvent;
	}

	private void FailLowMemory()
	{
		Stop();
		base.raise_NotifyStopForInsufficientMemory(this, EventArgs.Empty);
	}

	/// <summary>
	/// Does the same work as FailLowMemory, but its object parameter fits the WaitCallback shape so
	/// it can run from the thread pool.
	/// </summary>
	private void StopForInsufficientMemory(object stateInfo)
	{
		Stop();
		base.raise_NotifyStopForInsufficientMemory(this, EventArgs.Empty);
	}

	/// <summary>
	/// An abnormal stop is answered by calling TryStopStart.
	/// </summary>
	private void HandleAbnormalStop(object sender, EventArgs e)
	{
		TryStopStart();
	}

	public override object VideoFormatKey
	{
		get
		{
			// Finds the first entry that owns mEnumVideoFormat under any bit depth and returns
			// that entry's list key, so formats differing only in depth share one key.
			int i = 0;
			if (0 < mVideoFormatParameterList.Count)
			{
				while (true)
				{
					VideoFormatStruct videoFormatStruct = (VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
					if (videoFormatStruct.Key8Bit == mEnumVideoFormat || videoFormatStruct.Key12Bit == mEnumVideoFormat || videoFormatStruct.Key16Bit == mEnumVideoFormat)
					{
						break;
					}
					int num = i + 1;
					i = num;
					if (num >= mVideoFormatParameterList.Count)
					{
						break;
					}
				}
			}
			return mVideoFormatParameterList.GetKey(i);
		}
		set
		{
			SetVideoFormatKey(value);
		}
	}

	public override int NumberOfBits
	{
		set
		{
			// Only 8, 12 and -12 are accepted, and other values are ignored without error; -12
			// selects the 16-bit key.
			if (value != 8 && value != 12 && value != -12)
			{
				return;
			}
			if (value != mNumberOfBits)
			{
				int i = 0;
				VideoFormatStruct videoFormatStruct = default(VideoFormatStruct);
				if (0 < mVideoFormatParameterList.Count)
				{
					while (true)
					{
						videoFormatStruct = (VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
						if (videoFormatStruct.Key8Bit == mEnumVideoFormat || videoFormatStruct.Key12Bit == mEnumVideoFormat || videoFormatStruct.Key16Bit == mEnumVideoFormat)
						{
							break;
						}
						int num = i + 1;
						i = num;
						if (num >= mVideoFormatParameterList.Count)
						{
							break;
						}
					}
				}
				mNumberOfBits = value;
				// The same format is kept and only its key for the new depth is taken. With keys
				// 4, 5 and 6, setting 12 stores 5 and setting -12 stores 6, before NewVideoFormat
				// applies it.
				mEnumVideoFormat = ((value == -12) ? videoFormatStruct.Key16Bit : ((value != 12) ? videoFormatStruct.Key8Bit : videoFormatStruct.Key12Bit));
				NewVideoFormat();
			}
		}
	}

	public override bool Is8BitsAvailable
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			int i = 0;
			VideoFormatStruct videoFormatStruct = default(VideoFormatStruct);
			if (0 < mVideoFormatParameterList.Count)
			{
				while (true)
				{
					videoFormatStruct = (VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
					if (videoFormatStruct.Key8Bit == mEnumVideoFormat || videoFormatStruct.Key12Bit == mEnumVideoFormat || videoFormatStruct.Key16Bit == mEnumVideoFormat)
					{
						break;
					}
					int num = i + 1;
					i = num;
					if (num >= mVideoFormatParameterList.Count)
					{
						break;
					}
				}
			}
			// A negative key means the current format has no 8-bit variant.
			return videoFormatStruct.Key8Bit >= 0;
		}
	}

	public override bool Is10BitsAvailable
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			int i = 0;
			VideoFormatStruct videoFormatStruct = default(VideoFormatStruct);
			if (0 < mVideoFormatParameterList.Count)
			{
				while (true)
				{
					videoFormatStruct = (VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
					if (videoFormatStruct.Key8Bit == mEnumVideoFormat || videoFormatStruct.Key12Bit == mEnumVideoFormat || videoFormatStruct.Key16Bit == mEnumVideoFormat)
					{
						break;
					}
					int num = i + 1;
					i = num;
					if (num >= mVideoFormatParameterList.Count)
					{
						break;
					}
				}
			}
			// This property tests the 12-bit key.
			return videoFormatStruct.Key12Bit >= 0;
		}
	}

	public override bool Is16BitsAvailable
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			int i = 0;
			VideoFormatStruct videoFormatStruct = default(VideoFormatStruct);
			if (0 < mVideoFormatParameterList.Count)
			{
				while (true)
				{
					videoFormatStruct = (VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
					if (videoFormatStruct.Key8Bit == mEnumVideoFormat || videoFormatStruct.Key12Bit == mEnumVideoFormat || videoFormatStruct.Key16Bit == mEnumVideoFormat)
					{
						break;
					}
					int num = i + 1;
					i = num;
					if (num >= mVideoFormatParameterList.Count)
					{
						break;
					}
				}
			}
			return videoFormatStruct.Key16Bit >= 0;
		}
	}

	public override int MaxPixelBits => 12;

	public override object FrameRateKey
	{
		get => mEnumFrameRate;
		set => SetFrameRateKey(value);
	}

	public override int GetDarkLevelSettingFromLevel(double darkLevelLevel)
	{
		// The two-byte path multiplies by 16 and by 0.00390625, which divides by 16 overall: level
		// 32 gives setting 2, while one byte per pixel gives 512. GetDarkLevelLevel reverses both.
		if (mBytesPerPixel == 2)
		{
			return (int)Math.Round(darkLevelLevel * 16.0 * 0.00390625);
		}
		return (int)Math.Round(darkLevelLevel * 16.0);
	}

	public unsafe override int GetGainSettingFrom_dB(double gain_dB)
	{
		// Needs a live context; the native call maps dB to the camera's raw gain value.
		return (int)Module.bsusbcaptureDB2Gain(*mContext, gain_dB);
	}

	public unsafe override int GetShutterSettingFromDuration(double shutterDuration)
	{
		// The native call takes milliseconds, so the duration is scaled by 1000, turning 0.002
		// into 2.0; GetShutterDuration scales back by 0.001.
		return (int)Module.bsusbcaptureMs2ShutterSpeed(*mContext, shutterDuration * 1000.0);
	}

	public unsafe override double GetGain_dB(int gainSetting)
	{
		return Module.bsusbcaptureGain2DB(*mContext, gainSetting);
	}

	private unsafe void SetGainIncr(double* dIncr, AutoExposureStep AutoExposGainStep)
	{
		// Writes the auto-exposure gain step through the pointer: 1/3 for ShortStep, 0.75 for
		// MediumStep and 1.0 for anything else.
		if (AutoExposGainStep == AutoExposureStep.ShortStep)
		{
			*(double*)dIncr = 0.3333333333333333;
		}
		else if (AutoExposGainStep == AutoExposureStep.MediumStep)
		{
			*(double*)dIncr = 0.75;
		}
		else
		{
			*(double*)dIncr = 1.0;
		}
	}

	private double GetDarkLevelLevel(int darkLevelSetting)
	{
		if (mBytesPerPixel == 2)
		{
			// Inverse of GetDarkLevelSettingFromLevel: setting 2 gives 32 with two bytes per
			// pixel, and setting 40 gives 2.5 with one.
			return (double)darkLevelSetting * 16.0;
		}
		return (double)darkLevelSetting * 0.0625;
	}

	private unsafe double GetShutterDuration(int shutterSetting)
	{
		return (double)Module.bsusbcaptureShutterSpeed2Ms(*mContext, shutterSetting) * 0.001;
	}

	public override bool ExternalTrigger
	{
		[param: MarshalAs(UnmanagedType.U1)]
		set
		{
			// Turned on, NewTrigger sends the triggered capture; turned off, the free-running
			// capture of the current format is started again.
			if (value != mExternalTrigger)
			{
				mExternalTrigger = value;
				if (value)
				{
					NewTrigger();
				}
				else
				{
					ReconfigureCapture();
				}
			}
		}
	}

	public override bool RisingEdge
	{
		[param: MarshalAs(UnmanagedType.U1)]
		set
		{
			// Only a changed value calls NewTrigger, so reassigning the same value sends nothing;
			// the other trigger setters below follow the same rule.
			if (value != mRisingEdge)
			{
				mRisingEdge = value;
				NewTrigger();
			}
		}
	}

	public override bool PhotodiodeBias
	{
		[param: MarshalAs(UnmanagedType.U1)]
		set
		{
			if (value != mPhotodiodeBias)
			{
				mPhotodiodeBias = value;
				NewTrigger();
			}
		}
	}

	public override bool PreTrigger
	{
		[param: MarshalAs(UnmanagedType.U1)]
		set
		{
			if (value != mPreTrigger)
			{
				mPreTrigger = value;
				NewTrigger();
			}
		}
	}

	public override bool TriggerOutput
	{
		[param: MarshalAs(UnmanagedType.U1)]
		set
		{
			if (value != mTriggerOutput)
			{
				mTriggerOutput = value;
				NewTrigger();
			}
		}
	}

	public override int StrobeDelay
	{
		set
		{
			if (value != mStrobeDelay)
			{
				mStrobeDelay = value;
				NewTrigger();
			}
		}
	}

	public override bool TriggerOutputDelayAvailable
	{
		[return: MarshalAs(UnmanagedType.U1)]
		get
		{
			return true;
		}
	}

	private void OnTriggerCircuitRecognized(object sender, BooleanEventArgs e)
	{
		// Forwards the sender and arguments unchanged to the base class event.
		base.raise_TriggerCircuitRecognized(sender, e);
	}
}
