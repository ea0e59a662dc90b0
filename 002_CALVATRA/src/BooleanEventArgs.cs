/*
 * Carries a single boolean value, set at construction, to event handlers.
 */
using System;

public class BooleanEventArgs : EventArgs
{
	private bool mValue;

	public BooleanEventArgs(bool b)
	{
		mValue = b;
	}

	public bool Value
	{
		get
		{
			return mValue;
		}
	}
}
