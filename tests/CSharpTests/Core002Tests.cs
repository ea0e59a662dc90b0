// Tests of part 002's own rules: raw maximum, block averaging, SNR, the reports, the error log
// and the settings table.
using System;
using System.Collections;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using CALVATRA.Report;
using CALVATRA.Video;
using Xunit;

/// <summary>
/// The class is unsafe because the tests pin byte arrays and pass their pointers into frames.
/// </summary>
public unsafe class Core002Tests
{
    class SizedSource : VideoSource
    {
        /// <summary>
        /// Sets the protected size fields, so the SNR test gets a 20 x 20 source without any
        /// camera.
        /// </summary>
        public SizedSource(int width, int height) { mWidth = width; mHeight = height; }
    }

    // An 8-bit frame over the given buffer; rows are stride bytes long.
    static SingleVideoFrame Frame8(byte* buffer, int width, int height, int stride, int serial)
    {
        // The frame does not copy the buffer, so the pointer is valid only inside the caller's
        // fixed block.
        var frame = new SingleVideoFrame { Width = width, Height = height, RawBytesPerRow = stride, SerialNumber = serial };
        frame.RawPixel8 = buffer;
        return frame;
    }

    // The raw maximum behind automatic exposure leaves out row padding.
    [Fact]
    public void RawPixelMaxValueSkipsRowPadding()
    {
        // Width 3 and stride 4 give rows {1, 2, 3} and {4, 9, 5}. The padding bytes 250 and 255
        // would win if they were counted.
        byte[] raw = { 1, 2, 3, 250, 4, 9, 5, 255 };
        fixed (byte* p = raw)
            Assert.Equal(9, Frame8(p, 3, 2, 4, 1).GetRawPixelMaxValue());
    }

    // Block averaging.
    [Fact]
    public void BlockAverageIsTheMeanOfTheGatheredFrames()
    {
        var source = new VideoSource();
        var ready = new ManualResetEvent(false);
        source.ImageReady += (s, e) => ready.Set();
        source.NumberOfFramesToAverage = 2;
        source.AveragingMethod = AveragingMethods.Averaging;
        byte[] a = { 10, 20 }, b = { 30, 60 };
        fixed (byte* pa = a, pb = b)
        {
            // Each frame is announced several times, as a wake-up can be missed by the thread;
            // a frame whose serial number was already gathered is not counted again.
            foreach (var frame in new[] { Frame8(pa, 2, 1, 2, 1), Frame8(pb, 2, 1, 2, 2) })
            {
                // Each Sleep gives the averaging thread time to pick up the current frame before
                // the next trigger.
                source.CurrentRawVideoFrame = frame;
                for (int i = 0; i < 5; i++)
                {
                    Thread.Sleep(100);
                    source.TriggerTheAveragingCycle();
                }
            }
            Assert.True(ready.WaitOne(2000));
            short[,] mean = source.CurrentReadFrame.Pixel;
            // The averaged array holds counts times 128: the mean of 10 and 30 is 20, which gives
            // 2560.
            Assert.Equal(20 * 128, mean[0, 0]);
            Assert.Equal(40 * 128, mean[0, 1]);
        }
        source.AveragingMethod = AveragingMethods.NoAveraging;
    }

    // SNR measurement.
    [Fact]
    public void SnrAndFixedPatternNoiseOfKnownFrames()
    {
        // 20 x 20 frames give a 2 x 2 centre patch at rows and columns 9 and 10. Its pixels
        // have means 100, 102, 98 and 100 and alternate by +-1 from frame to frame.
        var source = new SizedSource(20, 20);
        double snr = 0, fpn = 0;
        // The handlers keep the last value reported. CalculateSNR has to be called before the
        // frames arrive.
        source.HereIsSNR += (s, e) => snr = e.Value;
        source.HereIsFixedPatternNoise += (s, e) => fpn = e.Value;
        source.CalculateSNR();
        // Every pixel outside the patch stays zero.
        byte[] raw = new byte[400];
        fixed (byte* p = raw)
        {
            var frame = Frame8(p, 20, 20, 20, 1);
            source.CurrentRawVideoFrame = frame;
            for (int n = 0; n < 100; n++)
            {
                int d = n % 2 == 0 ? 1 : -1;
                raw[9 * 20 + 9] = (byte)(100 + d);
                raw[9 * 20 + 10] = (byte)(102 + d);
                raw[10 * 20 + 9] = (byte)(98 + d);
                raw[10 * 20 + 10] = (byte)(100 + d);
                // The frame is marked written after the pixels are changed, and only then is the
                // SNR cycle triggered.
                frame.FinishWrite();
                source.TriggerSNRCycle();
            }
        }
        // Each pixel alternates by 1 over 100 frames, so its sample variance with n-1 is 100/99.
        // The SNR is the patch mean 100 over a deviation of 1/sqrt(0.99).
        Assert.Equal(100 * Math.Sqrt(0.99), snr, 6);
        // The pixel means differ from 100 by 0, 2, -2 and 0, so the squares sum to 8. Dividing by
        // 3 and taking the root gives 2*sqrt(2/3).
        Assert.Equal(2 * Math.Sqrt(2.0 / 3.0), fpn, 6);
    }

    static strcHeaderInfo Header() =>
        new strcHeaderInfo { strTitle = "Performance Report", strCameraType = "BC101", strVersion = "BeamStar 3.05" };

    // The text report.
    [Fact]
    public void TextReportHoldsHeaderAndSections()
    {
        string file = Path.GetTempFileName();
        var report = new ReportTxt();
        report.SetReportFileName(file);
        // The report methods return 1 on success.
        Assert.Equal(1, report.InitReport());
        report.CreateHeader(Header());
        report.AddSection("Numeric Data");
        report.AddName("Results 1");
        report.AddTextLine("Width 1.0");
        Assert.Equal(1, report.CloseTextFile());
        string[] lines = File.ReadAllLines(file);
        // The title is underlined with '=' to its 18 characters.
        Assert.Equal(new[] { "Performance Report", new string('=', 18), "Camera: BC101" }, lines.Take(3));
        // The section is underlined with '=' and the name with '-', each to its own length.
        Assert.Equal(new[] { "Numeric Data", new string('=', 12), "Results 1", new string('-', 9), "Width 1.0" }, lines.Skip(lines.Length - 5));
        File.Delete(file);
    }

    // The HTML report packed as MHT.
    [Fact]
    public void MhtReportPacksThePageAndItsImage()
    {
        var report = new ReportHtml();
        Assert.Equal(1, report.InitReport());
        report.CreateHeader(Header());
        report.AddSection("2D Displays");
        new Bitmap(4, 3).Save(Path.Combine(report.GetTmpDirPath(), "Image_1.png"));
        // The PNG is read now because DeleteTempDirectory removes it before the comparison.
        byte[] png = File.ReadAllBytes(Path.Combine(report.GetTmpDirPath(), "Image_1.png"));
        var images = new SortedList { { ImageNumEnum.DisplayImage, new strcImageDescription { bExists = true, strImageName = "Image_1.png", nWidth = 4, nHeight = 3 } } };
        report.AddImageList(images);
        // The page must be closed before CreateMhtFile packs it.
        Assert.Equal(1, report.CloseHtmlFile());
        string file = Path.GetTempFileName();
        report.SetReportFileName(file);
        Assert.Equal(1, report.CreateMhtFile());
        Assert.Equal(1, report.DeleteTempDirectory());

        string mht = File.ReadAllText(file);
        // The test takes the second double-quoted value in the file as the MIME boundary.
        string boundary = mht.Split('"')[3];
        string[] parts = mht.Split(new[] { "--" + boundary }, StringSplitOptions.None);
        // The four pieces are the preamble, the page, the image and the closing tail, so the file
        // has exactly two parts.
        Assert.Equal(4, parts.Length);
        // The body starts at the blank line that ends the part headers. FromBase64String skips the
        // surrounding CR and LF characters.
        Func<string, byte[]> body = part => Convert.FromBase64String(part.Substring(part.IndexOf("\r\n\r\n")));
        string html = Encoding.UTF8.GetString(body(parts[1]));
        Assert.Contains("<h2>2D Displays</h2>", html);
        Assert.Contains("<img src=\"Image_1.png\"", html);
        Assert.Contains("Content-Location: file:///Image_1.png", parts[2]);
        Assert.Equal(png, body(parts[2]));
        File.Delete(file);
    }

    class UnprintableException : Exception
    {
        /// <summary>
        /// Throwing here forces the logger onto its fallback text.
        /// </summary>
        public override string ToString() { throw new InvalidOperationException(); }
    }

    // An exception that cannot be printed is logged as "Nothing" and the logging call returns.
    [Fact]
    public void ErrorLogEntryOfAnUnprintableExceptionEnds()
    {
        var text = new MemoryStream();
        CALVATRA.Globals.ErrorLogStream = new StreamWriter(text);
        CALVATRA.Globals.LogErrors = true;
        try
        {
            // The entry is logged on another task, so a hang fails the wait instead of blocking
            // the test run.
            var logging = System.Threading.Tasks.Task.Run(() => CALVATRA.Globals.LogExceptionToErrorLog(new UnprintableException(), this, "Test"));
            Assert.True(logging.Wait(10000));
            CALVATRA.Globals.ErrorLogStream.Flush();
            Assert.Contains("Exception: Nothing, Sender: Core002Tests, Function: Test", Encoding.UTF8.GetString(text.ToArray()));
        }
        finally
        {
            // These globals are static, so they are reset to keep other tests from logging into
            // this stream.
            CALVATRA.Globals.LogErrors = false;
            CALVATRA.Globals.ErrorLogStream = null;
        }
    }

    // The three-argument extract hands the setting back and takes it out of the table.
    [Fact]
    public void ExtractedSettingIsHandedBack()
    {
        var table = new Hashtable { { "Zoom", 400.0 } };
        object value = null;
        CALVATRA.Globals.ExtractSettingFromHashtable(table, "Zoom", ref value);
        Assert.Equal(400.0, value);
        // The table loses the key once the value is handed back.
        Assert.False(table.Contains("Zoom"));
    }
}
