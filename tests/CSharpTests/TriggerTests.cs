using System;
using System.Collections;
using System.Windows.Forms;
using CALVATRA;
using CALVATRA.Video;
using Xunit;

// The camera panel clears its External Trigger box whenever the camera raises
// ExternalTriggerSwitchedTo, so the driver raises it only when the trigger goes off.
public class TriggerTests
{
    [Fact]
    public void SwitchingTheTriggerOnIsNotReportedAsSwitchedOff()
    {
        SortedList cameras = BC101.EnumerateCameras();
        var camera = (Camera)Activator.CreateInstance(((CameraInfo)cameras.GetByIndex(0)).CppCameraClass, new object[] { cameras.GetKey(0), (Control)null });
        var reported = new ArrayList();
        camera.ExternalTriggerSwitchedTo += (s, e) => reported.Add(e.Value);
        try
        {
            camera.ExternalTrigger = true;
            Assert.Empty(reported);
            camera.ExternalTrigger = false;
            Assert.Equal(new object[] { false }, reported.ToArray());
        }
        finally
        {
            camera.Close();
        }
    }
}
