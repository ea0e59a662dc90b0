/*
 * Carries a single double value, set at construction, to event handlers.
 */
using System;

public class DoubleEventArgs : EventArgs
{
	private double mValue;

	public DoubleEventArgs(double n)
	{
		mValue = n;
	}

	public double Value
	{
		get
		{
			return mValue;
		}
	}
}
