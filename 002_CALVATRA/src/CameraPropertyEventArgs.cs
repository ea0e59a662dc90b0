/*
 * Event data that carries one CameraProperty to the handlers of an event.
 */
using System;

public class CameraPropertyEventArgs : EventArgs
{
	public CameraPropertyEventArgs(CameraProperty c)
	{
        mControl = c;
	}

    public CameraProperty Control
    {
        get { return mControl; }
    }

    private CameraProperty mControl;
}
