#region Namespaces

using System; 

#endregion
#region Class Segment

/// <summary>
/// Evaluate and hold the parameters of a subset of the data points in a set of data.
/// </summary>
class Segment
{
    #region Members

    /// <summary>
	/// Index of the first point in the segment.
	/// </summary>
    public int IMin;

	/// <summary>
	/// Index of the last point in the segment.
	/// </summary>
    public int IMax;

	/// <summary>
	/// Minimum y value of this segment.
	/// </summary>
    public double mYMin;

	/// <summary>
	/// Maximum y value of this segment.
	/// </summary>
    public double mYMax;

	/// <summary>
	/// Mean y value of this segment.
	/// </summary>
    public double mYMean;

	/// <summary>
	/// Standard deviation of the y values of this segment.
	/// </summary>
    public double mYStD;

	/// <summary>
	/// Baseline offset of the y values of this segment.
	/// </summary>
    public double mBaseline;

	/// <summary>
	/// Two dimensional array of doubles, the data set that the segment represents.
	/// </summary>
    public double[,] mPlotData;

	/// <summary>
	/// True if mYMin has already been calculated.
	/// </summary>
    public bool mYMinCalculated;

	/// <summary>
	/// True if mYMax has already been calculated.
	/// </summary>
    public bool mYMaxCalculated;

	/// <summary>
	/// True if mYMean has already been calculated.
	/// </summary>
    public bool mYMeanCalculated;

	/// <summary>
	/// True if mYStD has already been calculated.
	/// </summary>
    public bool mYStDCalculated;

    #endregion


    public Segment()
    {
        this.mPlotData = (double[,])null;
        Baseline(0.0);
    }
    public void SetData(double[,] plotData)
    {

        this.mPlotData = plotData;

        Baseline(0.0);
    }


    public double XMin()
    {

        return Math.Min(mPlotData[0, IMin], mPlotData[0, IMax]);
    }
    public double XMax()
    {

        return Math.Max(mPlotData[0, IMin], mPlotData[0, IMax]);
    }



    public double YMin()
    {
        if (!mYMinCalculated)

        {

            mYMin = 100000000.0;
            for (int i = IMin; i <= IMax; i++)
            {
                mYMin = Math.Min(mPlotData[1, i] - mBaseline, mYMin);

            }
            mYMinCalculated = true;

        }
        return mYMin;
    }


    public double YMax()
    {
        if (!mYMaxCalculated)

        {

            mYMax = -100000000.0;
            for (int i = IMin; i <= IMax; i++)
            {
                mYMax = Math.Max(mPlotData[1, i] - mBaseline, mYMax);

            }
            mYMaxCalculated = true;

        }
        return mYMax;
    }


    public double Range()
    { return YMax() - YMin(); }


    public double YMean()
    {
        double num = 0.0;
        if (!mYMeanCalculated)

        {
            for (int i = IMin; i <= IMax; i++)

            {

                num = (mPlotData[1, i] - mBaseline) + num;

            }
            mYMean = num / (1 - IMin + IMax);
            mYMeanCalculated = true;

        }
        return mYMean;
    }


    public double YStD()

    {
        double num = 0.0;
        if (!mYStDCalculated)
        {

            for (int i = IMin; i <= IMax; i++)

            {

                num = Math.Pow(((mPlotData[1, i] - mBaseline) - YMean()), 2.0) + num;

            }
            mYStD = Math.Pow(num / (IMax - IMin), 0.5);
            mYStDCalculated = true;

        }
        return mYStD;
    }
    public void Baseline(double @base)

    {

        this.mBaseline = @base;


        this.mYMinCalculated = false;
        this.mYMaxCalculated = false;
        this.mYMeanCalculated = false;
        this.mYStDCalculated = false;
    }
}
#endregion
