/*
 * The rest of BC101: finding cameras on the bus, opening one by serial number, its format,
 * frame-rate and setting lists, the grab loop and the trigger circuit set-up. Format keys are the
 * library's video modes: 5 and 6 are 640 x 480, 8 and 9 the full 1024 x 768 sensor, the first of
 * each pair 8-bit and the second 10-bit. Frame-rate keys are the library's rates 0 to 4 (1.875 to
 * 30 frames per second). Start runs GrabVideo on its own thread; each grabbed image is copied into
 * a SingleVideoFrame that joins the ring buffer mRawFrame, and listeners hear of it through
 * ImageReady on the panel's thread.
 */
using System;
using System.Collections;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.InteropServices;

using CALVATRA;
using PtgreyBase;

namespace CALVATRA.Video
{
  public unsafe partial class BC101
  {
    /// <summary>
    /// Serial numbers of the cameras open in this process, reported as running by
    /// EnumerateCameras.
    /// </summary>
    static readonly ArrayList sOpenSerials = new ArrayList();

    const int PropertyBrightness = 0;
    const int PropertyAutoExposure = 1;
    const int PropertyShutter = 12;
    const int PropertyGain = 13;

    /// <summary>
    /// Lists the cameras on the bus, keyed by serial number (UInteger) with a CameraInfo value. The
    /// shared StaticContext is tied to each bus position in turn to read its serial number.
    /// </summary>
    public static SortedList EnumerateCameras()
    {
      SortedList list = new SortedList();
      uint count = 0;
      int status;

      status = Module.flycaptureBusCameraCount(&count);
      if (status != 0)
        throw Fail(status, null, "EnumerateCameras");
      if (count == 0)
        return list;

      if (StaticContext == null)
      {
        void** slot = (void**)Marshal.AllocHGlobal(sizeof(void*));
        status = Module.flycaptureCreateContext(slot);
        if (status != 0)
        {
          Module.delete(slot);
          throw Fail(status, null, "EnumerateCameras");
        }
        StaticContext = slot;
      }
      for (uint i = 0; i < count; i++)
      {
        uint sn = 0;
        if (Module.flycaptureInitialize(*StaticContext, i) != 0 ||
          Module.flycaptureGetCameraRegister(*StaticContext, Module.SerialNumberRegister, &sn) != 0)
          continue;

        CameraInfo info = new CameraInfo();
        info.CppCameraClass = typeof(BC101);
        info.Model = CameraModel.BC101.ToString();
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
    public BC101(uint serialNumber, Control controlCreationThread)
    {
      InitGrabbing();
      mControlCreationThread = controlCreationThread;
      mGrabTriesAllowed = 5;
      mDescription = "BC101";
      mModel = CameraModel.BC101;
      mExternalTriggerAvailable = true;
      // 7.4 micrometre square pixels, held in millimetres
      mPixelWidth = 0.0074;
      mPixelHeight = 0.0074;

      mContext = (void**)Marshal.AllocHGlobal(sizeof(void*));
      *mContext = null;
      Check(Module.flycaptureCreateContext(mContext), "BC101");
      int status = Module.flycaptureInitializeFromSerialNumber(*mContext, serialNumber);
      if (status != 0)
      {
        Module.flycaptureDestroyContext(*mContext);
        Module.delete(mContext);
        mContext = null;
        throw Fail(status, this, "BC101");
      }
      mSerialNumber = serialNumber;
      Check(Module.flycaptureSetGrabTimeoutEx(*mContext, mGrabTimeout), "BC101");
      mImage = (FlyCaptureImage*)Marshal.AllocHGlobal(sizeof(FlyCaptureImage));

      EnumerateVideoFormats();
      mNumberOfBits = 8;
      mEnumVideoFormat = ((VideoFormatStruct)mVideoFormatParameterList.GetByIndex(0)).Key8Bit;
      ApplyVideoFormat();
      EnumerateFrameRates();
      mEnumFrameRate = (int)mFrameRateList.GetKey(mFrameRateList.Count - 1);
      mFrameRate = FramesPerSecond(mEnumFrameRate);
      ReadSettings();

      mHBusEvent = new BooleanEventHandler(OnBusEvent);
      BusEventBusValid += mHBusEvent;
      AbnormalStop += new EventHandler(HandleAbnormalStop);
      lock (sOpenSerials)
      {
        sOpenSerials.Add(serialNumber);
      }
    }

    static CameraException Fail(int status, object sender, string function)
    {
      string message = Module.flycaptureErrorToString(status);
      if (Globals.LogErrors)
        Globals.LogFunctionReturnToErrorLog(function, message, sender == null ? typeof(BC101) : sender, function);

      CameraException eCamera = new CameraException(message);
      eCamera.Source = "Class BC101, Function " + function;
      eCamera.senderClass = typeof(BC101);
      eCamera.sender = sender;
      return eCamera;
    }

    /// <summary>
    /// Throws a CameraException with the library's text for a nonzero status.
    /// </summary>
    void Check(int status, string function)
    {
      if (status != 0)
        throw Fail(status, this, function);
    }

    /// <summary>
    /// The two formats the camera supports at some frame rate, keyed 0 and 1.
    /// </summary>
    protected override SortedList EnumerateVideoFormats()
    {
      if (mVideoFormatParameterList != null)
        return mVideoFormatList;

      mVideoFormatParameterList = new SortedList();
      mVideoFormatList = new SortedList();
      int[,] modes = { { 5, 6, 640, 480 }, { 8, 9, 1024, 768 } };
      for (int i = 0; i < modes.GetLength(0); i++)
      {
        bool supported = false;
        for (int rate = 0; rate <= 4 && !supported; rate++)
          Check(Module.flycaptureCheckVideoMode(*mContext, modes[i, 0], rate, &supported), "EnumerateVideoFormats");
        if (!supported)
          continue;

        VideoFormatStruct format = new VideoFormatStruct(modes[i, 0], modes[i, 1]);
        format.Width = (uint)modes[i, 2];
        format.Height = (uint)modes[i, 3];
        int n = mVideoFormatParameterList.Count;
        mVideoFormatParameterList.Add(n, format);
        mVideoFormatList.Add(n, modes[i, 2].ToString() + " x " + modes[i, 3].ToString());
      }
      return mVideoFormatList;
    }

    /// <summary>
    /// The rates the current format supports, rebuilt on each call since they differ by format.
    /// </summary>
    protected override SortedList EnumerateFrameRates()
    {
      SortedList list = new SortedList();
      for (int rate = 0; rate <= 4; rate++)
      {
        bool supported = false;
        Check(Module.flycaptureCheckVideoMode(*mContext, mEnumVideoFormat, rate, &supported), "EnumerateFrameRates");
        if (supported)
          list.Add(rate, FramesPerSecond(rate).ToString() + " fps");
      }
      mFrameRateList = list;
      return mFrameRateList;
    }

    /// <summary>
    /// Frames per second of the library's rate key: 1.875 doubled key times.
    /// </summary>
    static double FramesPerSecond(int key)
    {
      return 1.875 * (1 << key);
    }

    VideoFormatStruct CurrentVideoFormat()
    {
      return (VideoFormatStruct)mVideoFormatParameterList[VideoFormatKey];
    }

    /// <summary>
    /// Selects the format with this list key at the current bit depth.
    /// </summary>
    void SetVideoFormatKey(object value)
    {
      VideoFormatStruct format = (VideoFormatStruct)mVideoFormatParameterList[Convert.ToInt32(value)];
      int key = (mNumberOfBits == 10) ? format.Key10Bit : format.Key8Bit;
      if (key != mEnumVideoFormat)
      {
        mEnumVideoFormat = key;
        NewVideoFormat();
      }
    }

    void SetFrameRateKey(object value)
    {
      int key = Convert.ToInt32(value);
      if (key != mEnumFrameRate && EnumerateFrameRates().ContainsKey(key))
      {
        mEnumFrameRate = key;
        mFrameRate = FramesPerSecond(key);
        ReconfigureCapture();
        // the physical shutter time depends on the frame rate
        ReadSettings();
        raise_FrameRateChanged(this, EventArgs.Empty);
      }
    }

    /// <summary>
    /// Sizes the source from the current format and keeps the frame rate within what it allows.
    /// </summary>
    void ApplyVideoFormat()
    {
      VideoFormatStruct format = CurrentVideoFormat();
      bool tenBit = (mEnumVideoFormat == format.Key10Bit);

      mCustom = format.Custom;
      mImagePosLeft = format.ImagePosLeft;
      mImagePosTop = format.ImagePosTop;
      mWidth = (int)format.Width;
      mHeight = (int)format.Height;
      mBytesPerPixel = tenBit ? 2 : 1;
      mNumberOfGreyLevels = tenBit ? 1024 : 256;
      if (mFrameRateList != null)
      {
        SortedList rates = EnumerateFrameRates();
        if (!rates.ContainsKey(mEnumFrameRate))
        {
          mEnumFrameRate = (int)rates.GetKey(rates.Count - 1);
          mFrameRate = FramesPerSecond(mEnumFrameRate);
        }
      }
    }

    /// <summary>
    /// Applies format and rate, restarting a running stream with them; the grab thread is kept
    /// out by mVideoFormatMutex.
    /// </summary>
    void ReconfigureCapture()
    {
      mVideoFormatMutex.WaitOne();
      try
      {
        ApplyVideoFormat();
        if (mStreaming)
        {
          Check(Module.flycaptureStop(*mContext), "ReconfigureCapture");
          Check(Module.flycaptureStart(*mContext, mEnumVideoFormat, mEnumFrameRate), "ReconfigureCapture");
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
    void NewVideoFormat()
    {
      ReconfigureCapture();
      // the physical dark level depends on the bytes per pixel, the gain and shutter on the format
      ReadSettings();
      VideoFormatChangedChecks();
      raise_VideoFormatChanged(this, EventArgs.Empty);
    }

    /// <summary>
    /// Sends the external trigger state to the camera: line 0 becomes the trigger input with the
    /// chosen edge. The trigger circuit then gets the setup word if it changed.
    /// </summary>
    void NewTrigger()
    {
      if (mContext == null)
        return;

      if (mExternalTrigger)
        PutIOtoAsyncTrigger(0, mRisingEdge);
      Check(Module.flycaptureSetTrigger(*mContext, mExternalTrigger, mRisingEdge ? 1 : 0, 0, 0, 0), "NewTrigger");
      if (BuildTriggerSetupWord())
        SendSetupWordToTriggerHardware();
      // the panel clears its trigger box on this event, so it tells only of the trigger going off
      if (!mExternalTrigger)
        raise_ExternalTriggerSwitchedTo(this, new BooleanEventArgs(mExternalTrigger));
    }

    /// <summary>
    /// Packs the trigger circuit options into mTriggerSetupWord, bit 0 rising edge, bit 1
    /// photodiode bias, bit 2 pre-trigger and bit 3 trigger output. True when the word still has
    /// to reach the circuit.
    /// </summary>
    bool BuildTriggerSetupWord()
    {
      uint word = (mRisingEdge ? 1u : 0u) | (mPhotodiodeBias ? 2u : 0u) | (mPreTrigger ? 4u : 0u) | (mTriggerOutput ? 8u : 0u);
      if (word != mTriggerSetupWord)
      {
        mTriggerSetupWord = word;
        mTriggerSetupWordChanged = true;
      }
      return mTriggerSetupWordChanged;
    }

    /// <summary>
    /// Clocks the setup word to the trigger circuit as ExchangeTriggerPeriodBits clocks its query:
    /// the command 1, 1, 0 and then the four word bits, least significant first, each put on line
    /// 1 while line 2 is low and taken on its rising edge. A period exchange under way is given a
    /// second to finish, and it stands aside while mTriggerCommunicationActive is set.
    /// </summary>
    void SendSetupWordToTriggerHardware()
    {
      uint bits = 0x3u | (mTriggerSetupWord << 3);
      DateTime start = DateTime.Now;

      mTriggerCommunicationActive = true;
      try
      {
        while (mTriggerPeriodCommunicationActive && (DateTime.Now - start).TotalMilliseconds < 1000.0)
          Thread.Sleep(10);

        PutIO(2, false);
        for (int i = 0; i < 7; i++)
        {
          PutIO(2, false);
          PutIO(1, ((bits >> i) & 1u) != 0);
          Thread.Sleep(10);
          PutIO(2, true);
          Thread.Sleep(10);
        }
        PutIO(2, false);
        mTriggerSetupWordChanged = false;
      }
      finally
      {
        mTriggerCommunicationActive = false;
      }
    }

    /// <summary>
    /// Level of I/O line pin, bit 0 of its control register.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    public override bool GetIO(int pin)
    {
      uint value = 0;
      int status;

      if (pin < 0 || pin > 2)
        return false;

      if (Globals.LogErrors && Globals.LogCameraFunctionCalls)
        Globals.LogFunctionCallToErrorLog("flycaptureGetCameraRegister", this, "GetIO " + pin.ToString());

      status = Module.flycaptureGetCameraRegister(*mContext, 0x1110U + 0x10U * (uint)pin, &value);

      if (Globals.LogErrors && (Globals.LogReturnsFromCameraFunctionCalls || status != 0))
        Globals.LogFunctionReturnToErrorLog("flycaptureGetCameraRegister", Module.flycaptureErrorToString(status), this, "GetIO " + pin.ToString());

      if (status != 0)
        throw Fail(status, this, "GetIO");

      return (value & 1u) != 0;
    }

    /// <summary>
    /// Reads one setting from the camera into mSetting, with its physical value.
    /// </summary>
    void ReadSetting(CameraProperty index, int property)
    {
      SettingStruct s = (SettingStruct)mSetting[(int)index];
      bool present = false, automatic = false, autoSupported = false, manualSupported = false;
      int min = 0, max = 0, def = 0, value = 0, value2 = 0;

      Check(Module.flycaptureGetCameraPropertyRange(*mContext, property, &present, &min, &max, &def, &autoSupported, &manualSupported), "ReadSetting");
      if (!present)
        return;
      Check(Module.flycaptureGetCameraProperty(*mContext, property, &value, &value2, &automatic), "ReadSetting");
      s.Value = value;
      s.Min = min;
      s.Max = max;
      s.Auto = automatic;
      if (index == CameraProperty.DarkLevel)
        s.Physical = GetDarkLevelLevel(value);
      else if (index == CameraProperty.Gain)
        s.Physical = GetGain_dB(value);
      else if (index == CameraProperty.Shutter)
        s.Physical = GetShutterDuration(value);
    }

    void ReadSettings()
    {
      ReadSetting(CameraProperty.AutoExposure, PropertyAutoExposure);
      ReadSetting(CameraProperty.DarkLevel, PropertyBrightness);
      ReadSetting(CameraProperty.Gain, PropertyGain);
      ReadSetting(CameraProperty.Shutter, PropertyShutter);
    }

    static int PropertyOf(CameraProperty index)
    {
      if (index == CameraProperty.DarkLevel)
        return PropertyBrightness;
      if (index == CameraProperty.Gain)
        return PropertyGain;
      if (index == CameraProperty.Shutter)
        return PropertyShutter;
      return PropertyAutoExposure;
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

    void WriteSetting(CameraProperty index, int value, bool automatic)
    {
      int property = PropertyOf(index);

      if (Globals.LogErrors && Globals.LogCameraFunctionCalls)
        Globals.LogFunctionCallToErrorLog("flycaptureSetCameraProperty", this, "WriteSetting " + index.ToString());

      Check(Module.flycaptureSetCameraProperty(*mContext, property, value, 0, automatic), "WriteSetting");
      ReadSetting(index, property);
      OnCreationThread(delegate { raise_SettingChanged(this, new CameraPropertyEventArgs(index)); });
    }

    protected override void CycleAutoExposure()
    {
      CycleAutoExposure(mNumberOfGreyLevels - 1, SetGainIncr);
    }

    public override void Start()
    {
      if (mStreaming)
        return;

      StartGrabThread(delegate
      {
        if (Globals.LogErrors && Globals.LogCameraFunctionCalls)
          Globals.LogFunctionCallToErrorLog("flycaptureStart", this, "Start");

        Check(Module.flycaptureStart(*mContext, mEnumVideoFormat, mEnumFrameRate), "Start");
      });
    }

    /// <summary>
    /// Ends the grab loop, waits for its thread and stops the camera.
    /// </summary>
    public override void Stop()
    {
      if (!mStreaming)
        return;

      StopGrabThread(delegate { Check(Module.flycaptureStop(*mContext), "Stop"); });
    }

    protected override void GrabVideo()
    {
      GrabLoop(mGrabTriesAllowed, delegate { Module.flycaptureStop(*mContext); });
    }

    /// <summary>
    /// Grabs one image and adds it to the ring buffer as the current raw frame.
    /// </summary>
    protected override void GrabImage()
    {
      SingleVideoFrame frame;
      mVideoFormatMutex.WaitOne();
      try
      {
        int status = Module.flycaptureGrabImage2(*mContext, mImage);
        if (status != 0)
          throw Fail(status, this, "GrabImage");
        frame = NewFrame(mImage->pData, mImage->iCols, mImage->iRows, mImage->iRowInc, mImage->pixelFormat != Module.FLYCAPTURE_MONO8);
      }
      finally
      {
        mVideoFormatMutex.ReleaseMutex();
      }
      FrameArrived(frame);
    }

    protected override Control CreationThreadControl
    {
      get { return mControlCreationThread; }
    }

    /// <summary>
    /// Restarts the camera's stream after a run of failed grabs; the grab loop keeps going.
    /// </summary>
    void TryStopStart()
    {
      if (!mStreaming || mContext == null)
        return;

      int status = Module.flycaptureStop(*mContext);
      if (status == 0)
        status = Module.flycaptureStart(*mContext, mEnumVideoFormat, mEnumFrameRate);
      if (status != 0 && Globals.LogErrors)
        Globals.LogFunctionReturnToErrorLog("flycaptureStart", Module.flycaptureErrorToString(status), this, "TryStopStart");
    }

    /// <summary>
    /// Ends the native context and frees the image block; Close frees the context slot.
    /// </summary>
    void DestroyContext()
    {
      if (Globals.LogErrors && Globals.LogCameraFunctionCalls)
        Globals.LogFunctionCallToErrorLog("flycaptureDestroyContext", this, "DestroyContext");

      int status = Module.flycaptureDestroyContext(*mContext);

      if (Globals.LogErrors && (Globals.LogReturnsFromCameraFunctionCalls || status != 0))
        Globals.LogFunctionReturnToErrorLog("flycaptureDestroyContext", Module.flycaptureErrorToString(status), this, "DestroyContext");

      if (mImage != null)
      {
        Marshal.FreeHGlobal((IntPtr)mImage);
        mImage = null;
      }
      lock (sOpenSerials)
      {
        sOpenSerials.Remove(mSerialNumber);
      }
    }
  }
}
