using System;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Collections.Generic;

using CALVATRA;
using PtgreyBase;
using CALVATRA.Video;

namespace CALVATRA.Video
{
  [Serializable]
  public unsafe partial class BC101 : Camera
  {
    /// <summary>
    /// Shared by every BC101 instance; each instance subscribes its own handler, so one bus
    /// notification reaches all cameras.
    /// </summary>
    static BooleanEventHandler sBusEventBusValid;

    /// <summary>
    /// Synchronized on a static accessor locks the type object, so add, remove and raise cannot
    /// interleave across threads.
    /// </summary>
    static event BooleanEventHandler BusEventBusValid
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add { sBusEventBusValid = (BooleanEventHandler)Delegate.Combine(sBusEventBusValid, value); }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove { sBusEventBusValid = (BooleanEventHandler)Delegate.Remove(sBusEventBusValid, value); }
    }

    /// <summary>
    /// Handlers run while the type lock is held, so a handler that subscribes or unsubscribes from
    /// another thread and waits for it would block.
    /// </summary>
    [MethodImpl(MethodImplOptions.Synchronized)]
    static void raise_BusEventBusValid(object sender, BooleanEventArgs e)
    {
      if (sBusEventBusValid != null)
      {
        sBusEventBusValid(sender, e);
      }
    }

    /* Methods */
    public static void BusEventCallback(int message)
    {
      bool bUSValid;
      // Any nonzero message counts as a valid bus; only 0 reports it invalid. The event is raised
      // with a null sender because the callback is static.
      if (message == 0)
      {
        bUSValid = false;
      }
      else
      {
        bUSValid = true;
      }
      raise_BusEventBusValid(null, new BooleanEventArgs(bUSValid));
    }

    public override void Close()
    {
      // Listeners are told first, while streaming and the context are still alive, so they can act
      // before the camera goes down.
      raise_ShuttingDown(this, EventArgs.Empty);

      if (mStreaming)
        Stop();

      if (mContext != null)
        DestroyContext();
      Module.delete((void*)mContext);
      mContext = null;

      // Removing the handler matters because the static event would otherwise keep a reference to
      // this instance after it is closed.
      BusEventBusValid -= mHBusEvent;
    }

    public override object VideoFormatKey
    {
      get
      {
        // Linear search for the entry whose 8-bit or 10-bit key equals the current format; the key
        // found at that index is returned, so either bit depth of a format maps to the same key.
        BC101.VideoFormatStruct pVid;
        int i;

        // variables / properties
        i = 0;

        // statements
        if (i < mVideoFormatParameterList.Count)
        {
          do
          {
            pVid = (BC101.VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
            if (pVid.Key8Bit == mEnumVideoFormat || pVid.Key10Bit == mEnumVideoFormat)
              break;

            i += 1;
          }
          while (i < mVideoFormatParameterList.Count);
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
        BC101.VideoFormatStruct pVFormat;

        // variables / properties
        pVFormat = null;

        // statements
        if (value == 8 || value == 10)
        {
          // Only 8 and 10 are accepted, other values are silently ignored, and setting the current
          // depth again does nothing, which avoids reapplying the format.
          if (value != mNumberOfBits)
          {
            int i = 0;
            if (0 < mVideoFormatParameterList.Count)
            {
              do
              {
                pVFormat = (BC101.VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
                if (pVFormat.Key8Bit == mEnumVideoFormat || pVFormat.Key10Bit == mEnumVideoFormat)
                  break;

                i += 1;
              }
              while (i < mVideoFormatParameterList.Count);
            }

            mNumberOfBits = value;

            // The matching entry supplies the sibling key of the same format, for example moving
            // from its Key8Bit to its Key10Bit when 10 is chosen.
            if (value == 10)
              mEnumVideoFormat = pVFormat.Key10Bit;
            else
              mEnumVideoFormat = pVFormat.Key8Bit;

            // The depth and format key are updated before this call so the camera is reconfigured
            // with the new values.
            NewVideoFormat();
          }
        }
      }
    }

    public override bool Is10BitsAvailable
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get
      {
        int i;
        BC101.VideoFormatStruct pVFormat;

        // variables / properties
        i = 0;
        pVFormat = null;

        // statements
        if (i < mVideoFormatParameterList.Count)
        {
          do
          {
            pVFormat = (BC101.VideoFormatStruct)mVideoFormatParameterList.GetByIndex(i);
            if (pVFormat.Key8Bit == mEnumVideoFormat || pVFormat.Key10Bit == mEnumVideoFormat)
              break;

            i += 1;
          }
          while (i < mVideoFormatParameterList.Count);
        }

        // A negative Key10Bit on the current entry marks a format without a 10-bit variant.
        if (pVFormat.Key10Bit < 0)
          return false;

        return true;
      }
    }

    public override object FrameRateKey
    {
      get
      {
        return mEnumFrameRate;
      }
      set
      {
        SetFrameRateKey(value);
      }
    }

    public override int GetDarkLevelSettingFromLevel(double darkLevelLevel)
    {
      // The two branches are inverses of GetDarkLevelLevel: with 2 bytes per pixel, level 320
      // gives 320*16/256 = 20; otherwise level 2.5 gives 40, and 40*0.0625 returns 2.5.
      if (mBytesPerPixel == 2)
        return (int)Math.Round(darkLevelLevel*16.0/256.0);

      return (int)Math.Round(darkLevelLevel*16.0);
    }

    public override int GetGainSettingFrom_dB(double gain_dB)
    {
      double k;
      double valueSquared;

      // The same offset k is used in GetGain_dB, so both directions shift by the same amount for a
      // given format.
      k = 6.0404;

      if (mEnumVideoFormat == 8 || mEnumVideoFormat == 9)
        k = 9.4;

      // Below the threshold the inverse of the logarithmic curve is used. For example, with k =
      // 6.0404 and 0 dB, 10^(0.05*6.0404) is about 2.0046, and (1.0046*658)/3.0046 rounds to 220.
      // At the threshold, k + gain is 18.1248, which lands near setting 512, where GetGain_dB
      // switches curves.
      if (gain_dB < 18.1248 - k)
      {
        valueSquared = Math.Pow(10.0, 0.05*(k + gain_dB));
        return (int)Math.Round((valueSquared - 1.0)*658.0/(valueSquared + 1.0));
      }

      // The constant equals 1/0.0354, which inverts the linear branch of GetGain_dB: 15 dB with k
      // = 6.0404 gives 21.0404*28.2486, about 594, and 594*0.0354 - 6.0404 returns about 14.99.
      return (int)Math.Round((k + gain_dB)*28.248587570621467);
    }

    public override int GetShutterSettingFromDuration(double shutterDuration)
    {
      double val2;
      double val1;
      double d1val;

      val2 = 30.0;
      val1 = 16000.0;
      if (mEnumVideoFormat == 8 || mEnumVideoFormat == 9)
      {
        val2 = 15.0;
        val1 = 12000.0;
      }

      // The result scales with the current frame rate. For example, rate 30 and duration 0.001
      // with the default constants give 30*16000*0.001/30 = 16.
      d1val = mFrameRate;
      return (int)Math.Round(d1val * val1 * (shutterDuration / val2));
    }

    public override double GetGain_dB(int gainSetting)
    {
      double k;
      double temp;

      k = 6.0404;

      if (mEnumVideoFormat == 8 || mEnumVideoFormat == 9)
        k = 9.4;

      // The settings 0 to 511 use the logarithmic curve (setting 220 gives about 0 dB when k =
      // 6.0404) and higher settings use the linear one. The two pieces meet near 512.
      if (gainSetting < 512)
      {
        temp = Math.Log10((double)(gainSetting + 658)/(double)(658 - gainSetting))*20.0 - k;
        // Rounding residue around zero is snapped to exactly 0, so a setting that encodes 0 dB
        // reports 0 rather than a tiny value.
        if (Math.Abs(temp) < 0.0001)
          temp = 0.0;
        return temp;
      }

      return gainSetting*0.0354 - k;
    }

    void SetGainIncr(double* dIncr, AutoExposureStep AutoExposGainStep)
    {
      // The step is returned through the pointer; any step other than ShortStep or MediumStep gets
      // 1.0.
      if (AutoExposGainStep == AutoExposureStep.ShortStep)
      {
        *dIncr = 0.3333333333333333;
        return;
      }

      if (AutoExposGainStep == AutoExposureStep.MediumStep)
      {
        *dIncr = 0.75;
        return;
      }

      *dIncr = 1.0;
    }

    double GetDarkLevelLevel(int darkLevelSetting)
    {
      if (mBytesPerPixel == 2)
        return darkLevelSetting*16.0;

      return darkLevelSetting*0.0625;
    }

    double GetShutterDuration(int shutterSetting)
    {
      double dShut;
      double val2;
      double val1;

      dShut = shutterSetting;

      val2 = 30.0;
      val1 = 16000.0;
      if (mEnumVideoFormat == 8 || mEnumVideoFormat == 9)
      {
        val2 = 15.0;
        val1 = 12000.0;
      }

      // This inverts GetShutterSettingFromDuration: setting 16 at rate 30 gives 30*16/(30*16000) =
      // 0.001. If mFrameRate is 0, the double division yields infinity or NaN instead of throwing.
      return val2 * dShut / (mFrameRate * val1);
    }

    public override bool ExternalTrigger
    {
      [param: MarshalAs(UnmanagedType.U1)]
      set
      {
        // Trigger mode and trigger output both go through NewTrigger, but only when the value
        // actually changes.
        if (value != mExternalTrigger)
        {
          mExternalTrigger = value;
          NewTrigger();
        }
      }
    }

    public override bool RisingEdge
    {
      [param: MarshalAs(UnmanagedType.U1)]
      set
      {
        if (value != mRisingEdge)
        {
          mRisingEdge = value;
          // These options only alter the setup word for the trigger circuit. It is sent only when
          // BuildTriggerSetupWord returns true, otherwise the new value is just stored.
          if (BuildTriggerSetupWord())
            SendSetupWordToTriggerHardware();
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
          if (BuildTriggerSetupWord())
            SendSetupWordToTriggerHardware();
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
          if (BuildTriggerSetupWord())
            SendSetupWordToTriggerHardware();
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

    public override bool ContinuouslyQueryTriggerPeriod
    {
      [return: MarshalAs(UnmanagedType.U1)]
      get
      {
        return mContinueTriggerPeriodCycle;
      }
    }

    void OnTriggerCircuitRecognized(object sender, BooleanEventArgs e)
    {
      raise_TriggerCircuitRecognized(sender, e);
    }

    void TriggerPeriodCom()
    {
      uint triggerPeriodMultipliedby10;

      // A setup-word exchange in progress, or the cycle being switched off, takes priority, and
      // the query is skipped.
      if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
        return;

      // This flag is raised for the whole exchange and lowered on every exit, whether the exchange
      // succeeds or fails.
      mTriggerPeriodCommunicationActive = true;
      if (!ExchangeTriggerPeriodBits(out triggerPeriodMultipliedby10))
      {
        mTriggerPeriodCommunicationActive = false;
        return;
      }

      // last thing is to signal containing thread, so it knows it's safe to continue
      PutIO(2, false);
      mTriggerPeriodCommunicationActive = false;
      // The circuit returns the period in tenths: a raw value of 1234 becomes 123.4. Seventeen
      // bits cap it at 131071, which is 13107.1.
      mTriggerPeriodMS = triggerPeriodMultipliedby10*0.1;
      // The cycle may have been switched off while the last bits were read. In that case the value
      // is discarded and the period is reset to 0 rather than reported.
      if (mContinueTriggerPeriodCycle)
      {
        raise_HereIsTriggerPeriodMS(this, new DoubleEventArgs(mTriggerPeriodMS));
        return;
      }

      mTriggerPeriodMS = 0.0;
    }

    // clocks the query out on line 1 with line 2, then clocks 17 bits of the period back in;
    // returns false as soon as the exchange is interrupted
    bool ExchangeTriggerPeriodBits(out uint triggerPeriodMultipliedby10)
    {
      int i;
      int j;
      bool bit;
      bool lastBit;
      bool b;

      // The output stays 0 on every early return, so callers must rely on the boolean result and
      // not on the value.
      triggerPeriodMultipliedby10 = 0;
      lastBit = false;

      // The same check is repeated before every IO access, so the exchange stops within one step,
      // at most about 10 ms of sleep, of being cancelled. A full run takes at least 10 + 3*20 +
      // 17*20 = 410 ms of sleeps on the calling thread.
      if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
        return false;

      PutIO(2, false);
      if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
        return false;

      // The data line starts low and the 10 ms settle delay comes before the first clock, which
      // matches the lastBit starting value of false.
      PutIO(1, false);
      Thread.Sleep(10);
      i = 0;
      do
      {
        // This yields the query pattern 0, 1, 0 for i = 0, 1, 2: (1>>1)&1 = 0, (2>>1)&1 = 1 and
        // (4>>1)&1 = 0.
        bit = (1 << i >> 1 & 1) != 0;
        if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
          return false;

        PutIO(2, false);
        // The data line is written only when the bit changes, so an unchanged bit costs no
        // register write. The write happens while the clock is low, and the clock goes high only
        // after the 10 ms settle.
        if (bit != lastBit)
        {
          if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
            return false;

          PutIO(1, bit);
          lastBit = bit;
        }

        Thread.Sleep(10);
        if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
          return false;

        PutIO(2, true);
        Thread.Sleep(10);
        i += 1;
      }
      while (i < 3);

      if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
        return false;

      GetIO(1);
      // Seventeen bits are read least significant first. Each is sampled right after the clock's
      // rising edge, so the bit read at j = 3 sets value bit 3.
      j = 0;
      do
      {
        if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
          return false;

        PutIO(2, false);
        Thread.Sleep(10);
        if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
          return false;

        PutIO(2, true);
        if (mTriggerCommunicationActive || !mContinueTriggerPeriodCycle)
          return false;

        b = GetIO(1);
        if (b)
          triggerPeriodMultipliedby10 |= 1u << j;

        Thread.Sleep(10);
        j += 1;
      }
      while (j < 17);

      // A cancellation that arrives during the last sleep still discards the result.
      return !mTriggerCommunicationActive && mContinueTriggerPeriodCycle;
    }

    public override void PutIO(int pin, [MarshalAs(UnmanagedType.U1)] bool value)
    {
      // variables / properties
      int status;
      uint setting;
      int roundedVal;
      CameraException eCamera;

      // statements
      status = 0;
      // Bit 0 carries the requested level and the upper bits are fixed, so true writes 0x80010001
      // and false writes 0x80010000. Passing through int keeps the same bit pattern when it is
      // stored as uint.
      roundedVal = (int)(value ? 0x80010001 : 0x80010000);
      setting = (uint)roundedVal;
      // Each line has its own register, 16 bytes apart, and the same setting pattern applies to
      // all three. A pin outside 0 to 2 writes nothing, leaves status at 0 and returns without an
      // error.
      if (pin == 0)
      {
        // Fn for IO line0 is 4368
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIO 0");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1110U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIO 0");
      }
      else if (pin == 1)
      {
        // Fn for IO line1 is 4384
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIO 1");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1120U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIO 1");
      }
      else if (pin == 2)
      {
        // Fn for IO line2 is 4400
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIO 2");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1130U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIO 2");
      }

      // A failure from the register call is logged above when error logging is on, and is then
      // always thrown with this camera as sender.
      if (status != 0)
      {
        eCamera = new CameraException(Module.flycaptureErrorToString(status));
        eCamera.Source = "Class BC101, Function __FUNCTION__";
        eCamera.senderClass = typeof(BC101);
        eCamera.sender = this;
        throw eCamera;
      }
    }

    public void PutIOtoAsyncTrigger(int pin, [MarshalAs(UnmanagedType.U1)] bool risingEdge)
    {
      // variables / properties
      int status;
      int roundedVal;
      uint setting;
      CameraException eCamera;

      status = 0;
      // The same line registers as PutIO, but with a different mode in the upper bits. Bit 0 is
      // set when risingEdge is true.
      roundedVal = (int)(risingEdge ? 0x80020001 : 0x80020000);
      setting = (uint)roundedVal;

      if (pin == 0)
      {
        // Fn for IO line0 is 4368
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoAsyncTrigger 0");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1110U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoAsyncTrigger 0");
      }
      else if (pin == 1)
      {
        // Fn for IO line1 is 4384
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoAsyncTrigger 1");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1120U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoAsyncTrigger 1");
      }
      else if (pin == 2)
      {
        // Fn for IO line2 is 4400
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoAsyncTrigger 2");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1130U, setting);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoAsyncTrigger 2");
      }

      if (status != 0)
      {
        eCamera = new CameraException(Module.flycaptureErrorToString(status));
        eCamera.Source = "Class BC101, Function __FUNCTION__";
        eCamera.senderClass = typeof(BC101);
        eCamera.sender = this;
        throw eCamera;
      }
    }

    public void PutIOtoStrobe(int pin, double microseconds)
    {
      // variables / properties
      int status;
      CameraException exCamera;
      uint roundedData;

      // statements
      status = 0;
      // The duration is scaled and clamped into 1 to 65535, so 10 gives 491.52, which rounds to
      // 492; 0 or a tiny value still writes 1, and anything above about 1333.3 writes 65535.
      roundedData = (uint)Math.Round(microseconds * 49.152);
      if (roundedData < 1)
        roundedData = 1;
      else if (roundedData > 65535)
        roundedData = 65535;

      if (pin == 0)
      {
        // Fn for IO line0 is 4368, its strobe value is 4372
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 0");

        // The line's mode register is written before the duration register 4 bytes above it, so
        // each line is switched to the 0x80030000 mode and then given its length.
        status = Module.flycaptureSetCameraRegister(*mContext, 0x1110U, 0x80030000U);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 0");

        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 1");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1114U, roundedData);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 1");
      }
      else if (pin == 1)
      {
        // Fn for IO line1 is 4384, its strobe value is 4388
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 2");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1120U, 0x80030000U);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 2");

        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 3");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1124U, roundedData);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 3");
      }
      else if (pin == 2)
      {
        // Fn for IO line2 is 4400, its strobe value is 4404
        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 4");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1130U, 0x80030000U);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 4");

        if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogCameraFunctionCalls)
          CALVATRA.Globals.LogFunctionCallToErrorLog("flycaptureSetCameraRegister", this, "PutIOtoStrobe 5");

        status = Module.flycaptureSetCameraRegister(*mContext, 0x1134U, roundedData);

        if (CALVATRA.Globals.LogErrors && (CALVATRA.Globals.LogReturnsFromCameraFunctionCalls || status != 0))
          CALVATRA.Globals.LogFunctionReturnToErrorLog("flycaptureSetCameraRegister", Module.flycaptureErrorToString(status), this, "PutIOtoStrobe 5");
      }

      if (status != 0)
      {
        exCamera = new CameraException(Module.flycaptureErrorToString(status));
        exCamera.Source = "Class BC101, Function __FUNCTION__";
        exCamera.senderClass = typeof(BC101);
        exCamera.sender = this;
        throw exCamera;
      }
    }

    /// <summary>
    /// An entry in mVideoFormatParameterList that ties a format's 8-bit and 10-bit keys together.
    /// The short constructor leaves Custom false and the mode, position and size fields at zero.
    /// </summary>
    class VideoFormatStruct
    {
      /* Fields */
      public int Key8Bit;
      public int Key10Bit;
      public bool Custom;
      public uint Mode;
      public uint ImagePosLeft;
      public uint ImagePosTop;
      public uint Width;
      public uint Height;

      /* Methods */
      public VideoFormatStruct(int key8Bit, int key10Bit)
      {
        Key8Bit = key8Bit;
        Key10Bit = key10Bit;
        Custom = false;
      }

      public VideoFormatStruct(int key8Bit, int key10Bit, [MarshalAs(UnmanagedType.U1)] bool custom, uint mode, uint imagePosLeft, uint imagePosTop, uint width, uint height)
      {
        this.Key8Bit = key8Bit;
        this.Key10Bit = key10Bit;
        this.Custom = custom;
        this.Mode = mode;
        this.ImagePosLeft = imagePosLeft;
        this.ImagePosTop = imagePosTop;
        this.Width = width;
        this.Height = height;
      }
    }

    /// <summary>
    /// Fixed at 300; the shown code does not say which unit it is in.
    /// </summary>
    const int mGrabTimeout = 300;

    static void** StaticContext = null;
    int mGrabTriesAllowed;
    BooleanEventHandler mHBusEvent;
    /// <summary>
    /// Every register write passes the context stored at this pointer, so it must stay valid until
    /// Close sets it to null.
    /// </summary>
    void** mContext;
    int mEnumVideoFormat;
    uint mImagePosLeft;
    uint mImagePosTop;
    bool mCustom;
    int mEnumFrameRate;
    Thread mTriggerPeriodThread;
    bool mValidTriggerCircuit;
    double mTriggerLockoutMS;
    uint mTriggerSetupWord;
    /// <summary>
    /// When set, this makes the trigger period exchange abandon itself at its next check, so the
    /// setup word and the period query never drive the lines at the same time.
    /// </summary>
    bool mTriggerCommunicationActive;
    bool mTriggerPeriodCommunicationActive;
    bool mTriggerSetupWordChanged;
    bool mContinueTriggerPeriodCycle;
    double mTriggerPeriodMS;
    Control mControlCreationThread;
    FlyCaptureImage* mImage;

    void FailLowMemory()
    {
      Stop();
      raise_NotifyStopForInsufficientMemory(this, EventArgs.Empty);
    }

    /// <summary>
    /// The same as FailLowMemory, but with an object parameter so it fits thread pool and timer
    /// callback signatures.
    /// </summary>
    void StopForInsufficientMemory(object stateInfo)
    {
      Stop();
      raise_NotifyStopForInsufficientMemory(this, EventArgs.Empty);
    }

    void HandleAbnormalStop(object sender, EventArgs e)
    {
      // Wired as an event handler; it restarts capture through TryStopStart instead of leaving the
      // camera stopped.
      TryStopStart();
    }
    //
    // Managed wrapper for the unmanaged Point Grey Research Module
    //

  } // end of class BC101


  ////////////////////////////////////////////////
  //
  // CLASS: PtgreyManagedWrapper
  //
  // description: This class contains a startup stubs for the crt0 initialization.
  //					Do not create an instance of this class.

  public class PtgreyManagedWrapper
  {
    ////////////////////////////////////////////////
    // Stub Methods to Call the CRT initialization from C#
    public static int minitialize()
    {
      int returnV;

      // Returns 0 on success and 1 after any exception, which is logged when exception logging is
      // enabled and is always written to the console.
      returnV = 0;
      try
      {
        Module.__crt_dll_initialize();
      }
      catch (Exception evalue)
      {
        if (Globals.LogErrors && Globals.LogExceptions)
          Globals.LogExceptionToErrorLog(evalue, typeof(PtgreyManagedWrapper), "minitialize");

        Console.WriteLine(evalue);
        returnV = 1;
      }

      return returnV;
    }

    public static int mterminate()
    {
      int returnV;

      // Mirrors minitialize: 0 on success, 1 after an exception, which is logged in the same way.
      returnV = 0;
      try
      {
        Module.__crt_dll_terminate();
      }
      catch (Exception evalue)
      {
        if (Globals.LogErrors && Globals.LogExceptions)
          Globals.LogExceptionToErrorLog(evalue, typeof(PtgreyManagedWrapper), "mterminate");

        Console.WriteLine(evalue);
        returnV = 1;
      }

      return returnV;
    }
  }
}
