''' <summary>
''' Plain containers of pass/fail settings, where each check has an Active flag and a Min/Max pair;
''' nothing here checks values or the order of min and max.
''' </summary>
Module PassFailData

    ''' <summary>
    ''' Limits for numeric beam results: bEnabled is the master switch, and each Active flag selects
    ''' one check whose bounds are the matching dMin and dMax fields; everything starts off and at
    ''' zero.
    ''' </summary>
    Public Class NumericPassFailData
        ''' <summary>
        ''' Starts as XY, alongside the checks that have separate X and Y bounds.
        ''' </summary>
        Public Aligned As AxisAligned = AxisAligned.DefaultXY
        Public bEnabled As Boolean = False
        Public bTotalPowerActive As Boolean = False
        Public bPeakPowerDensityActive As Boolean = False
        Public bPeakToAverageActive As Boolean = False
        Public bEllipticityActive As Boolean = False
        Public bRotationActive As Boolean = False
        Public bCentroidLocationActive As Boolean = False
        Public bPeakLocationActive As Boolean = False
        Public b4SigmaActive As Boolean = False
        Public bKnifeEdgeActive As Boolean = False
        Public b13_5PerActive As Boolean = False
        ''' <summary>
        ''' The percentage for this check is stored in dUserPercent, and its bounds in the
        ''' dMinUserPer and dMaxUserPer fields for each axis.
        ''' </summary>
        Public bUserPerActive As Boolean = False
        Public dUserPercent As Double = 0.0
        Public dMinTotalPower As Double = 0.0
        Public dMaxTotalPower As Double = 0.0
        Public dMinPeakPowerDensity As Double = 0.0
        Public dMaxPeakPowerDensity As Double = 0.0
        Public dMinPeakToAverage As Double = 0.0
        Public dMaxPeakToAverage As Double = 0.0
        Public dMinEllipticity As Double = 0.0
        Public dMaxEllipticity As Double = 0.0
        Public dMinRotation As Double = 0.0
        Public dMaxRotation As Double = 0.0
        ''' <summary>
        ''' Location and width checks keep separate X and Y bound pairs, so one Active flag governs
        ''' four fields.
        ''' </summary>
        Public dMinCentroidLocationX As Double = 0.0
        Public dMaxCentroidLocationX As Double = 0.0
        Public dMinCentroidLocationY As Double = 0.0
        Public dMaxCentroidLocationY As Double = 0.0
        Public dMinPeakLocationX As Double = 0.0
        Public dMaxPeakLocationX As Double = 0.0
        Public dMinPeakLocationY As Double = 0.0
        Public dMaxPeakLocationY As Double = 0.0
        Public dMin4SigmaX As Double = 0.0
        Public dMax4SigmaX As Double = 0.0
        Public dMin4SigmaY As Double = 0.0
        Public dMax4SigmaY As Double = 0.0
        Public dMinKnifeEdgeX As Double = 0.0
        Public dMaxKnifeEdgeX As Double = 0.0
        Public dMinKnifeEdgeY As Double = 0.0
        Public dMaxKnifeEdgeY As Double = 0.0
        ''' <summary>
        ''' Bounds for the check switched by b13_5PerActive.
        ''' </summary>
        Public dMin13_5PerX As Double = 0.0
        Public dMax13_5PerX As Double = 0.0
        Public dMin13_5PerY As Double = 0.0
        Public dMax13_5PerY As Double = 0.0
        Public dMinUserPerX As Double = 0.0
        Public dMaxUserPerX As Double = 0.0
        Public dMinUserPerY As Double = 0.0
        Public dMaxUserPerY As Double = 0.0
    End Class

    ''' <summary>
    ''' Same scheme for Gaussian results, with a single Min/Max pair per check and no X/Y split.
    ''' </summary>
    Public Class GaussianPassFailData
        Public bEnabled As Boolean = False
        Public bWActive As Boolean = False
        Public b2WActive As Boolean = False
        Public bFWHMActive As Boolean = False
        Public bCorrelationActive As Boolean = False
        Public bPeakHeightActive As Boolean = False
        Public bPeakToAverageActive As Boolean = False
        Public bModulationActive As Boolean = False
        ''' <summary>
        ''' A stored setting that nothing in these classes acts on.
        ''' </summary>
        Public bProfileTypeIsLine As Boolean = False
        ''' <summary>
        ''' Bounds for the check switched by bWActive; the 2W, FWHM and later pairs follow the flags
        ''' in the same order.
        ''' </summary>
        Public dMinW As Double = 0.0
        Public dMaxW As Double = 0.0
        Public dMin2W As Double = 0.0
        Public dMax2W As Double = 0.0
        Public dMinFWHM As Double = 0.0
        Public dMaxFWHM As Double = 0.0
        Public dMinCorrelation As Double = 0.0
        Public dMaxCorrelation As Double = 0.0
        Public dMinPeakHeight As Double = 0.0
        Public dMaxPeakHeight As Double = 0.0
        Public dMinPeakToAverage As Double = 0.0
        Public dMaxPeakToAverage As Double = 0.0
        Public dMinModulation As Double = 0.0
        Public dMaxModulation As Double = 0.0
    End Class

    ''' <summary>
    ''' Same scheme for top-hat results; bProfileTypeIsLine and bAxisIsX record which profile the
    ''' limits belong to, and each check has a single bound pair.
    ''' </summary>
    Public Class TopHatPassFailData
        Public bEnabled As Boolean = False
        Public bTopHatFitPerActive As Boolean = False
        Public bWidthHeightActive As Boolean = False
        Public bMeanActive As Boolean = False
        Public bMaximumActive As Boolean = False
        Public bMinimumActive As Boolean = False
        Public bMaxOverMinActive As Boolean = False
        Public bStdDeviationActive As Boolean = False
        Public bStdDevOverMeanActive As Boolean = False
        Public bInclinationActive As Boolean = False
        Public bProfileTypeIsLine As Boolean = False
        Public bAxisIsX As Boolean = False
        ''' <summary>
        ''' Bounds for the check switched by bTopHatFitPerActive; the pairs below follow the
        ''' remaining flags in order.
        ''' </summary>
        Public dMinTopHatFitPer As Double = 0.0
        Public dMaxTopHatFitPer As Double = 0.0
        Public dMinWidthHeight As Double = 0.0
        Public dMaxWidthHeight As Double = 0.0
        Public dMinMean As Double = 0.0
        Public dMaxMean As Double = 0.0
        Public dMinMaximum As Double = 0.0
        Public dMaxMaximum As Double = 0.0
        Public dMinMinimum As Double = 0.0
        Public dMaxMinimum As Double = 0.0
        Public dMinMaxOverMin As Double = 0.0
        Public dMaxMaxOverMin As Double = 0.0
        Public dMinStdDeviation As Double = 0.0
        Public dMaxStdDeviation As Double = 0.0
        Public dMinStdDevOverMean As Double = 0.0
        Public dMaxStdDevOverMean As Double = 0.0
        ''' <summary>
        ''' Bounds for bInclinationActive, the last of the checks.
        ''' </summary>
        Public dMinInclination As Double = 0.0
        Public dMaxInclination As Double = 0.0
    End Class


End Module
