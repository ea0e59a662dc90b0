/*
 * Carries a single integer value, set at construction, to event handlers.
 */
using System;

public class IntegerEventArgs : EventArgs
{
	private int mValue;

	public IntegerEventArgs(int n)
	{
		mValue = n;
	}

	public int Value
	{
		get
		{
			return mValue;
		}
	}
}
