/*
 * The rest of Module: the bus-index initialisation BC101.EnumerateCameras needs to read each
 * camera's serial number, the image struct flycaptureGrabImage2 fills, and the C++ operator delete
 * and runtime hooks BC101 calls, which are managed here.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;

namespace PtgreyBase
{
    [StructLayout(LayoutKind.Sequential)]
    public struct FlyCaptureTimestamp
    {
        public uint ulSeconds;
        public uint ulMicroSeconds;
        public uint ulCycleSeconds;
        public uint ulCycleCount;
        public uint ulCycleOffset;
    }

    /// <summary>
    /// One grabbed image; pData points into the library's buffer and stays valid until the next
    /// grab on the same context.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public unsafe struct FlyCaptureImage
    {
        public int iRows;
        public int iCols;
        public int iRowInc;
        public int videoMode;
        public FlyCaptureTimestamp timeStamp;
        public byte* pData;
        [MarshalAs(UnmanagedType.U1)]
        public bool bStippled;
        public int pixelFormat;
        public int iNumImages;
        public fixed uint ulReserved[5];
    }
}

internal partial class Module
{
    /// <summary>
    /// FlyCapture's 8-bit mono pixel format; any other format of this camera is 16 bits a pixel.
    /// </summary>
    public const int FLYCAPTURE_MONO8 = 0x00000001;

    /// <summary>
    /// Camera register holding the serial number.
    /// </summary>
    public const uint SerialNumberRegister = 0x1F20U;

    /// <summary>
    /// Ties a context to the camera at this position on the bus.
    /// </summary>
    [DllImport("pgrflycapture.dll")]
    [SuppressUnmanagedCodeSecurity]
    public static extern unsafe int flycaptureInitialize(void* context, uint busIndex);

    /// <summary>
    /// BC101 allocates its context slot with Marshal.AllocHGlobal, so this frees it; null is
    /// ignored.
    /// </summary>
    public static unsafe void delete(void* p)
    {
        Marshal.FreeHGlobal((IntPtr)p);
    }

    /// <summary>
    /// The C++ runtime needs no start-up or shutdown of its own here.
    /// </summary>
    public static void __crt_dll_initialize()
    {
    }

    public static void __crt_dll_terminate()
    {
    }
}
