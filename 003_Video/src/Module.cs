/*
 * Declares the entry points into the native FlyCapture library and forwards its bus notifications
 * to the managed camera class. Most calls take a context pointer. That pointer is created by
 * flycaptureCreateContext, tied to one camera by flycaptureInitializeFromSerialNumber, and
 * released by flycaptureDestroyContext once the camera is no longer used. Each call returns an int
 * status code, which flycaptureErrorToString turns into text. Values are returned through pointer
 * out-parameters, so callers must run in an unsafe context and pass addresses of locals.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

internal partial class Module
{
    /// <summary>
    /// SuppressUnmanagedCodeSecurity drops the per-call permission stack walk for these imports.
    /// This matters for calls made once per frame, such as grabbing.
    /// </summary>
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureStop(void* context);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureStart(void* context, int videoMode, int frameRate);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureCreateContext(void** context);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureDestroyContext(void* context);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureCheckVideoMode(void* context, int videoMode, int frameRate, bool* supported);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGetCurrentVideoMode(void* context, int* videoMode, int* frameRate);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureBusCameraCount(uint* count);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGrabImage2(void* context, PtgreyBase.FlyCaptureImage* image);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureInitializeFromSerialNumber(void* context, uint serial);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern int flycaptureGetLibraryVersion();
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureSetCameraProperty(void* context, int property, int value, int value2, [MarshalAs(UnmanagedType.U1)] bool isAuto);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGetCameraProperty(void* context, int property, int* value, int* value2, bool* isAuto);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGetCameraPropertyRange(void* context, int property, bool* present, int* minimum, int* maximum, int* defaultValue, bool* autoSupported, bool* manualSupported);
    /// <summary>
    /// The returned char pointer is marshaled as an ANSI string.
    /// </summary>
    [DllImport("pgrflycapture.dll", EntryPoint = "flycaptureErrorToString", CharSet = CharSet.Ansi)]
    private static extern IntPtr flycaptureErrorToStringNative(int error);
    public static string flycaptureErrorToString(int error)
    {
        return Marshal.PtrToStringAnsi(flycaptureErrorToStringNative(error));
    }
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureStartCustomImage(void* context, uint mode, uint left, uint top, uint width, uint height, float bandwidth, int format);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGetCameraRegister(void* context, uint registerAddress, uint* value);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureSetCameraRegister(void* context, uint registerAddress, uint value);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureSetGrabTimeoutEx(void* context, uint timeout);
    /// <summary>
    /// Reports the trigger state field by field, with rawValue alongside the decoded polarity,
    /// source, mode and parameter. SetTrigger takes the same fields except rawValue.
    /// </summary>
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureGetTrigger(void* context, bool* enabled, int* polarity, int* source, int* rawValue, int* mode, int* parameter);
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureSetTrigger(void* context, [MarshalAs(UnmanagedType.U1)] bool enabled, int polarity, int source, int mode, int parameter);

    /// <summary>
    /// pparm and param are discarded. Only the message code reaches BC101.BusEventCallback.
    /// </summary>
    public static unsafe void OnBusEvent(void* pparm, int message, uint param)
    {
        CALVATRA.Video.BC101.BusEventCallback(message);
    }

    /// <summary>
    /// Prints a trace line and returns 1, which under the Win32 DllMain convention reports success.
    /// </summary>
    public static unsafe int DllMain(void* hModule, uint dwReason, void* lpvReserved)
    {
        Console.WriteLine("Ptgrey::DllMain is called...");
        return 1;
    }
}
