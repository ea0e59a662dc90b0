/*
 * Keeps running statistics over a stream of values in plain serializable holders that UtilFun
 * updates one value at a time. StatisticsData accumulates count, sum and sum of squares, so the
 * mean and sample standard deviation are recomputed per value without storing the series.
 * DistanceData tracks how far each value moves from the previous one and the overall min-to-max
 * spread. A holder has to go through ResetStats before its first value, because only a set
 * bFirstValue seeds the minima and maxima. TimeDuration holds two integers and no logic.
 */
using System;


namespace UtilFun
{
    [Serializable]
    public class TimeDuration
    {
        public int nUnits;
        public int nValue;
    }

    /// <summary>
    /// A new object starts with bFirstValue false, so until ResetStats runs its first value is
    /// compared against the zero minimum and maximum.
    /// </summary>
    [Serializable]
    public class StatisticsData
    {
        public bool bFirstValue = false;

        public double dSum = 0;
        public double dSumSqr = 0;
        public int lCounter = 0;

        public double dMinValue = 0;
        public double dMaxValue = 0;

        public double dStdDev = 0;
        public double dAverage = 0;

    }

    [Serializable]
    public class DistanceData
    {
        public bool bFirstValue = false;

        public double dDistance = 0;
        public double dDistanceMean = 0;
        public double dLargestPtoP = 0;

        public double dMinCentroid = 0;
        public double dMaxCentroid = 0;

        public double dPrevCentroid = 0;
        public double dAverage = 0;
    }

    // =======================================================
    [Serializable]
    public class UtilFun
    {

        public UtilFun()
        {
        }

        /// <summary>
        /// Clears every field and sets bFirstValue, so the next AddValueToDistStats call seeds min,
        /// max and previous value.
        /// </summary>
        public void ResetStats(DistanceData StatsData)
        {

            StatsData.bFirstValue = true;
            StatsData.dDistance = 0;
            StatsData.dDistanceMean = 0;
            StatsData.dLargestPtoP = 0;
            StatsData.dMaxCentroid = 0;
            StatsData.dMinCentroid = 0;
            StatsData.dPrevCentroid = 0;

            StatsData.dAverage = 0;
        }

        public void ResetStats(StatisticsData StatsData)
        {

            StatsData.bFirstValue = true;
            StatsData.dSum = 0;
            StatsData.dSumSqr = 0;
            StatsData.lCounter = 0;
            StatsData.dMaxValue = 0;
            StatsData.dMinValue = 0;
            StatsData.dAverage = 0;
            StatsData.dStdDev = 0;
        }

        /// <summary>
        /// Example after a reset, adding 2, 4, 6: the first call sets sum 2, squares 4, count 1;
        /// then sum 6, squares 20, count 2, average 3, deviation sqrt((20-36/2)/1)=1.414; then sum
        /// 12, squares 56, count 3, average 4, deviation sqrt((56-144/3)/2)=2.
        /// </summary>
        public int AddValueToStats(StatisticsData StatsData, double dValue)
        {

            if (StatsData.bFirstValue)
            {
                StatsData.dMinValue = dValue;
                StatsData.dMaxValue = dValue;
                StatsData.dAverage = dValue;
                StatsData.dSum = dValue;
                StatsData.dSumSqr = dValue * dValue;
                StatsData.lCounter = 1;
                StatsData.dStdDev = 0;
                StatsData.bFirstValue = false;
            }
            else
            {
                StatsData.dMinValue = Math.Min(dValue, StatsData.dMinValue);
                StatsData.dMaxValue = Math.Max(dValue, StatsData.dMaxValue);

                StatsData.dSum = StatsData.dSum + dValue;
                StatsData.dSumSqr = StatsData.dSumSqr + dValue * dValue;
                StatsData.lCounter = StatsData.lCounter + 1;

                if (StatsData.lCounter != 0)
                    StatsData.dAverage = StatsData.dSum / StatsData.lCounter;

                StatsData.dStdDev = StdDeviation(StatsData.dSum, StatsData.dSumSqr, StatsData.lCounter);
            }

            return 1;
        }

        /// <summary>
        /// Example after a reset, adding 5, 8, 3: 5 seeds min, max and previous; 8 gives distance 3
        /// and spread 3; 3 gives distance 5, min 3, max 8, spread 5. dDistanceMean measures from
        /// dAverage, which this method reads but never writes.
        /// </summary>
        public int AddValueToDistStats(DistanceData StatsData, double dValue)
        {

            if (StatsData.bFirstValue)
            {
                StatsData.dDistance = 0;
                StatsData.dDistanceMean = 0;
                StatsData.dLargestPtoP = 0;
                StatsData.dMinCentroid = dValue;
                StatsData.dMaxCentroid = dValue;
                StatsData.dPrevCentroid = dValue;
                StatsData.bFirstValue = false;
            }
            else
            {
                StatsData.dDistance = Math.Abs(dValue - StatsData.dPrevCentroid);
                StatsData.dDistanceMean = Math.Abs(dValue - StatsData.dAverage);
                StatsData.dMinCentroid = Math.Min(dValue, StatsData.dMinCentroid);
                StatsData.dMaxCentroid = Math.Max(dValue, StatsData.dMaxCentroid);
                StatsData.dLargestPtoP = Math.Abs(StatsData.dMaxCentroid - StatsData.dMinCentroid);
                StatsData.dPrevCentroid = dValue;
            }

            return 1;
        }

        public string BWLogTextFormat(double dValue)
        // Formats a beam wander value for the text log: fixed point with one decimal, as the
        // CSV log writes it; the caller pads it to its column.
        {
            return dValue.ToString("f1");
        }

        // Protected methods.
        protected double StdDeviation(double dSum, double dSumSqr, int lCount)
        // Calculates the Standard Deviation of the supplied data set.
        // Sum - Sum of the data set
        // Sumsqr - Sum of all squares in the data set.
        // Count - The number of elements in the data set.
        {

            if (lCount <= 1)
            {
                return (0);
            }
            else
            {
                // Sample deviation with an n-1 divisor; Math.Abs keeps a slightly negative
                // rounding result from turning into NaN under Math.Sqrt.
                return Math.Sqrt(Math.Abs((dSumSqr - dSum * dSum / lCount) / (lCount - 1)));
            }
        }

    }



}
