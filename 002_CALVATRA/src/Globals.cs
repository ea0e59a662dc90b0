/*
 * Declares global-namespace enums used by the UI and camera code, and four event delegate types
 * whose handlers receive the sender and a typed argument object. Every enum member has an explicit
 * value, so any code that casts these enums to or from integers depends on those numbers staying
 * put.
 */
#region Namespaces

using System;
#endregion

#region UI Enums
public enum AutoExposureDirection
{
    Up = 0,
    Down = 1
}

public enum AutoExposureStep
{
    ShortStep = 0,
    MediumStep = 1,
    LongStep = 2
}

public enum AveragingMethods
{
    NoAveraging = 0,
    Averaging = 1
}

public enum Axis
{
    None = 0,
    X = 1,
    Y = 2,
    BothXY = 3,
    EllipseMajor = 4,
    EllipseMinor = 5,
    BothMajorMinor = 6,
    Radial = 7
}

public enum AxisAligned
{
    DefaultXY = 0,
    MajorMinor = 1
}

public enum CameraModel
{
    BC101 = 0,
    BC102 = 1,
    BC103 = 2,
    BC201 = 3,
    SP503U = 4,
    SP620U = 5,
    BeamStar2 = 6,
    CameraKodak = 7,
    CameraOrca_Pro = 8,
    Dalsa4m60 = 9,
    FMVU_03MTM = 10,
    IXON = 11,
    KOLA_01 = 12,
    OOI = 13,
    Pantera16 = 14,
    Pryometrics_Thermal_Imager = 15,
    PyrocamIIIHR = 16,
    Sentry35 = 17,
    Sentry45 = 18
}

/// <summary>
/// CameraProperty, DurationUnitsEnum and LogTypeEnum are serializable; binary serialization stores
/// an enum as its number, so renumbering changes what saved data reads back as.
/// </summary>
[Serializable]
public enum CameraProperty
{
    AutoExposure = 0,
    DarkLevel = 1,
    Gain = 2,
    Shutter = 3
}

public enum ColorTableStyle
{
    Normal = 0
}

[Serializable]
public enum DurationUnitsEnum
{
    HOURS = 0,
    MIN = 1,
    SEC = 2
}

[Serializable]
public enum LogTypeEnum
{
    CSV = 0,
    TXT = 1,
}

public enum ModulationTypeEnum
{
    Manual = 0,
    Best = 1,
    Worst = 2
}

public enum ProfileType
{
    Line = 0,
    Sum = 1
}

public enum ScalingMethod
{
    Decimation = 0,
    Averaging = 1
}
#endregion

#region Event Handlers
/// <summary>
/// All four delegates share the sender-plus-arguments event shape.
/// </summary>
public delegate void BooleanEventHandler(object sender, BooleanEventArgs e);

public delegate void CameraPropertyEventHandler(object sender, CameraPropertyEventArgs e);

public delegate void DoubleEventHandler(object sender, DoubleEventArgs e);

public delegate void IntegerEventHandler(object sender, IntegerEventArgs e);
#endregion
