/*
 * Declares the native entry points of the camera's capture library and a few Windows kernel calls,
 * and routes the library's bus notifications into the managed camera class. Most native calls take
 * an opaque context pointer that bsusbcaptureCreateContext writes into a caller-supplied slot.
 * Creation therefore comes before every other context call, and bsusbcaptureDestroyContext ends
 * the context's use. BusEventNotify is the bridge from native code: it hands the message to
 * BeamStarUSB.BusEventCallback, which raises a static event. BeamStarUSBManagedWrapper wraps C
 * runtime setup and teardown as calls that report failure by returning 1 instead of throwing.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

/// <summary>
/// Holds only static interop declarations and the two native-facing callbacks; it keeps no state of
/// its own.
/// </summary>
internal partial class Module
{
	/// <summary>
	/// The native text returned here is marshalled into a managed string as ANSI.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll", EntryPoint = "bsusbcaptureErrorToString", CharSet = CharSet.Ansi)]
	private static extern IntPtr bsusbcaptureErrorToStringNative(int error);
	internal static string bsusbcaptureErrorToString(int error)
	{
		return Marshal.PtrToStringAnsi(bsusbcaptureErrorToStringNative(error));
	}

	/// <summary>
	/// SuppressUnmanagedCodeSecurity on this and the following imports skips the runtime's security
	/// stack walk on each call.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern int bsusbcaptureGetLibraryVersion();

	/// <summary>
	/// Bound by export name through EntryPoint; the serial number and model are written through the
	/// two pointers, and the info block comes back as a native pointer.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll", EntryPoint = "bq")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe BeamStarUSBBase.BSUSBCaptureInfo* GetCameraInfo(int cameraNumber, uint* sn, int* model);

	/// <summary>
	/// Context form of the camera-info lookup; the status goes out through resultCode while the
	/// return value is the info pointer.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll", EntryPoint = "br")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe BeamStarUSBBase.BSUSBCaptureInfo* GetContextCameraInfo(void* context, int* resultCode);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureBusCameraCount(uint* info);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe void delete(void* p0);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureStop(void* context);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureStart(void* context);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetCurrentVideoMode(void* context, int width, int height);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureStartCustomImage(void* context, uint posX, uint posY, uint width, uint height, uint mode, float frameRate);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetGrabTimeout(void* context, uint milliseconds);

	/// <summary>
	/// Writes the new context into *context; the value stored there is what every later
	/// context-taking call receives, as BeamStarUSB does by passing *mContext.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureCreateContext(void** context);

	/// <summary>
	/// Ends the context made by bsusbcaptureCreateContext; no context call may follow it.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureDestroyContext(void* context);

	[DllImport("BeamStarUSBAPI.dll", EntryPoint = "bt", CharSet = CharSet.Auto)]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe sbyte* GetErrorText(int param);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureCheckVideoMode(void* context, int width, int height, bool* supported);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCurrentVideoMode(void* context, int* width, int* height);

	/// <summary>
	/// Gain and shutter conversions depend on the connected camera, so they need a live context;
	/// BeamStarUSB uses these pairs to translate between dB or milliseconds and raw settings.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureDB2Gain(void* context, double dB);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureMs2ShutterSpeed(void* context, double ms);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetCameraGain(void* context, int gain, bool automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe double bsusbcaptureGain2DB(void* context, int gain);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe double bsusbcaptureShutterSpeed2Ms(void* context, int shutterSpeed);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraTrigger(void* context, uint* posX, uint* posY, uint* width, uint* height, uint* mode, int* gain, int* shutterSpeed, uint* frameRate);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetCameraTrigger(void* context, uint posX, uint posY, uint width, uint height, int gain, int shutterSpeed, uint frameRate);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureUnpack12(byte* data, int loops, byte* buffer, int* rowBytes);

	/// <summary>
	/// Allocates from the library's own heap; blocks from here are given back through delete rather
	/// than any managed free.
	/// </summary>
	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe void* @new(uint size);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGrabImage(void* context, BeamStarUSBBase.BSUSBCaptureImage* image);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureInitialize(void* context, uint signaling);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraPixelSize(void* context, double* width, double* height);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetCameraBrightness(void* context, int brightness, bool automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureSetCameraShutter(void* context, int shutterSpeed, bool automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraBrightness(void* context, int* brightness, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraGain(void* context, int* gain, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraShutter(void* context, int* shutterSpeed, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraBrightnessRange(void* context, int* min, int* max, int* step, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraGainRange(void* context, int* min, int* max, int* step, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int bsusbcaptureGetCameraShutterRange(void* context, int* min, int* max, int* step, bool* automatic);

	[DllImport("BeamStarUSBAPI.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int _DllMainCRTStartup(void* hDllHandle, uint dwReason, void* lpreserved);

	[DllImport("KERNEL32.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern void Sleep(uint dwMilliseconds);

	/// <summary>
	/// Atomically stores Value into *Target and returns the previous value, as the Win32 call
	/// defines.
	/// </summary>
	[DllImport("KERNEL32.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern unsafe int InterlockedExchange(System.Int32* Target, int Value);

	[DllImport("KERNEL32.dll")]
	[SuppressUnmanagedCodeSecurity]
	internal static extern uint GetCurrentThreadId();

	/// <summary>
	/// Native bus callback: pparm and param are ignored, and only message reaches BusEventCallback,
	/// where zero becomes false and any other value becomes true.
	/// </summary>
	public unsafe static void BusEventNotify(void* pparm, int message, uint param)
	{
		CALVATRA.Video.BeamStarUSB.BusEventCallback(message);
	}

	/// <summary>
	/// Returning 1 reports success under the DllMain convention; the call itself only writes a
	/// console line.
	/// </summary>
	public unsafe static int DllMain(HINSTANCE__* hModule, uint dwReason, void* lpvReserved)
	{
		Console.WriteLine("BeamStarUSB::DllMain is called...");
		return 1;
	}
}

namespace CALVATRA.Video
{
	/// <summary>
	/// Static helpers for C runtime start-up and shutdown; they keep no state.
	/// </summary>
	public class BeamStarUSBManagedWrapper
	{
		/// <summary>
		/// Returns 0 when __crt_dll_initialize completes and 1 if it throws. The exception is
		/// always printed to the console, but it goes to the error log only when both LogErrors and
		/// LogExceptions are set.
		/// </summary>
		public unsafe static int minitialize()
		{
			int num;
			try
			{
				Module.__crt_dll_initialize();
				num = 0;
			}
			catch (Exception ex)
			{
				if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
				{
					CALVATRA.Globals.LogExceptionToErrorLog(ex, typeof(BeamStarUSBManagedWrapper), "minitialize");
				}
				Console.WriteLine(ex);
				num = 1;
			}
			return num;
		}

		/// <summary>
		/// Mirrors minitialize for __crt_dll_terminate, with the same 0 or 1 result and the same
		/// logging rules.
		/// </summary>
		public unsafe static int mterminate()
		{
			int num;
			try
			{
				Module.__crt_dll_terminate();
				num = 0;
			}
			catch (Exception ex)
			{
				if (CALVATRA.Globals.LogErrors && CALVATRA.Globals.LogExceptions)
				{
					CALVATRA.Globals.LogExceptionToErrorLog(ex, typeof(BeamStarUSBManagedWrapper), "mterminate");
				}
				Console.WriteLine(ex);
				num = 1;
			}
			return num;
		}
	}
}
