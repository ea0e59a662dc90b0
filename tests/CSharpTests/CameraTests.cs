/*
 * Runs the camera drivers end to end. Open builds the driver named by the first listed camera's
 * CameraInfo, and WritePgm writes a binary PGM and points CAMERA_STANDIN_IMAGE at it. Grab starts
 * streaming and waits for one ImageReady, and AssertPixels checks every delivered pixel against
 * the function that drew the image. The environment variable is process-wide, so the image a grab
 * reads is whichever file was written last. Each test closes its camera in a finally block.
 */
using System;
using System.Collections;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using CALVATRA.Video;
using Xunit;

// The camera drivers as CameraControlPanel.OpenCamera uses them, over the native stand-ins, which
// grab the PGM named by CAMERA_STANDIN_IMAGE.
public class CameraTests
{
    /// <summary>
    /// Uses the first entry only; an empty list makes GetByIndex throw ArgumentOutOfRangeException.
    /// The driver is built from the serial-number key and a null control.
    /// </summary>
    static Camera Open(SortedList cameras)
    {
        var info = (CameraInfo)cameras.GetByIndex(0);
        return (Camera)Activator.CreateInstance(info.CppCameraClass, new object[] { cameras.GetKey(0), (Control)null });
    }

    /// <summary>
    /// Samples go row by row after the P5 header. With no path given, a unique temporary name is
    /// used, so tests do not overwrite each other's images.
    /// </summary>
    static string WritePgm(int w, int h, int maxval, Func<int, int, int> value, string path = null)
    {
        path = path ?? Path.Combine(Path.GetTempPath(), "camera-" + Guid.NewGuid().ToString("N") + ".pgm");
        using (var s = File.Create(path))
        {
            byte[] header = System.Text.Encoding.ASCII.GetBytes("P5\n" + w + " " + h + "\n" + maxval + "\n");
            s.Write(header, 0, header.Length);
            for (int y = 0; y < h; y++)
                for (int x = 0; x < w; x++)
                {
                    int v = value(x, y);
                    // PGM needs two bytes per sample above 255, high byte first: 1000 is written
                    // as 3 then 232.
                    if (maxval > 255)
                        s.WriteByte((byte)(v >> 8));
                    s.WriteByte((byte)v);
                }
        }
        Environment.SetEnvironmentVariable("CAMERA_STANDIN_IMAGE", path);
        return path;
    }

    // Starts the camera and returns the frame current after the first ImageReady, or null.
    static SingleVideoFrame Grab(Camera camera, int timeoutMs)
    {
        // The handler is attached before Start, so the first frame's event cannot be missed.
        var ready = new ManualResetEvent(false);
        EventHandler handler = (s, e) => ready.Set();
        camera.ImageReady += handler;
        camera.Start();
        bool got = ready.WaitOne(timeoutMs);
        camera.ImageReady -= handler;
        // On a timeout the camera is left streaming, which the failure test relies on.
        return got ? camera.CurrentRawVideoFrame : null;
    }

    static unsafe void AssertPixels(SingleVideoFrame f, Func<int, int, int> value)
    {
        for (int y = 0; y < f.Height; y++)
            for (int x = 0; x < f.Width; x++)
            {
                // RawBytesPerRow counts bytes, so it is halved to index 16-bit pixels: for a
                // stride of 2048 bytes, pixel (3, 1) is element 1027.
                int v = f.RawPixel16 != null ? f.RawPixel16[y * f.RawBytesPerRow / 2 + x] : f.RawPixel8[y * f.RawBytesPerRow + x];
                // Assert runs only on a mismatch, and it reports the first wrong pixel's expected
                // and actual values.
                if (v != value(x, y))
                    Assert.Equal(value(x, y), v);
            }
    }

    // The BeamStar USB camera, found and opened as the panel does, streams the image's pixels.
    [Fact]
    public void LiveVideoDeliversThePgmPixels()
    {
        Camera camera = Open(BeamStarUSB.EnumerateCameras());
        // For example, pixel (2, 1) holds 2*3 + 1*7 = 13.
        Func<int, int, int> value = (x, y) => (x * 3 + y * 7) % 256;
        // The image matches the camera's size, so file pixels map one to one onto frame pixels.
        string path = WritePgm(camera.Width, camera.Height, 255, value);
        try
        {
            SingleVideoFrame f = Grab(camera, 5000);
            Assert.NotNull(f);
            Assert.Equal(camera.Width, f.Width);
            AssertPixels(f, value);
            camera.Stop();
            Assert.False(camera.IsStreaming);
        }
        finally
        {
            camera.Close();
            File.Delete(path);
        }
    }

    // The BC101's 10-bit format delivers 16-bit pixels.
    [Fact]
    public void TenBitFormatDeliversSixteenBitPixels()
    {
        Camera camera = Open(BC101.EnumerateCameras());
        try
        {
            // The test expects this last format to be 1024 pixels wide.
            camera.VideoFormatKey = camera.VideoFormatList.GetKey(camera.VideoFormatList.Count - 1);
            camera.NumberOfBits = 10;
            // The cast checks that the base class sees the same bit depth.
            Assert.Equal(10, ((VideoSource)camera).NumberOfBits);
            Assert.Equal(2, camera.BytesPerPixel);
            Func<int, int, int> value = (x, y) => (x + 5 * y) % 1024;
            // A maxval of 1023 makes WritePgm write two bytes per sample.
            string path = WritePgm(camera.Width, camera.Height, 1023, value);
            SingleVideoFrame f = Grab(camera, 5000);
            camera.Stop();
            // The file is deleted before the asserts because no finally block covers it.
            File.Delete(path);
            Assert.NotNull(f);
            Assert.Equal(1024, f.Width);
            AssertPixels(f, value);
        }
        finally
        {
            camera.Close();
        }
    }

    // Error path: a grab that fails (no image file) delivers nothing; the stream is restarted
    // after a run of failures and frames come once the image is there.
    [Fact]
    public void FailedGrabsDeliverNothingUntilTheImageReturns()
    {
        Camera camera = Open(BeamStarUSB.EnumerateCameras());
        string path = Path.Combine(Path.GetTempPath(), "camera-missing-" + Guid.NewGuid().ToString("N") + ".pgm");
        Environment.SetEnvironmentVariable("CAMERA_STANDIN_IMAGE", path);
        try
        {
            // With no file, a second passes without any frame.
            Assert.Null(Grab(camera, 1000));
            Assert.True(camera.IsStreaming);
            var ready = new ManualResetEvent(false);
            // A fresh handler is needed because Grab removed its own.
            camera.ImageReady += (s, e) => ready.Set();
            // Writing the image at the missing path lets later grabs succeed without reopening the
            // camera.
            WritePgm(camera.Width, camera.Height, 255, (x, y) => 100, path);
            Assert.True(ready.WaitOne(5000));
            camera.Stop();
        }
        finally
        {
            camera.Close();
            File.Delete(path);
        }
    }
}
