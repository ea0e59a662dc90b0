Option Strict Off
Option Explicit On 
''' <summary>
''' Each member has an explicit value, so the integer stored for a choice keeps its meaning even
''' if the members are reordered.
''' </summary>
Public Enum AlignmentType
    DefaultXY = 0
    BeamAxis = 1
    LocalXY = 2
    LocalBeamAxis = 3
End Enum
''' <summary>
''' ModulationTypeEnum and CursorAlignedEnum both use 0 for Manual, so a field of either type
''' that was never assigned starts as Manual.
''' </summary>
Public Enum ModulationTypeEnum
    Manual = 0
    Best = 1
    Worst = 2
End Enum
Public Enum CursorAlignedEnum
    Manual = 0
    Peak = 1
    Centroid = 2
End Enum
Public Enum CursorType
    X = 0
    Y = 1
    XY = 2
End Enum
Public Enum EnteringExtTrigger
    SetShutter = 0
    KeepPresentShutter = 1
End Enum
''' <summary>
''' Every flag is False in a new instance and the flags are independent, so any combination of
''' markers can be set.
''' </summary>
Public Structure MarkerToDisplay
    Dim bPeakMarker As Boolean
    Dim bCentroidMarker As Boolean
    Dim bMajorMinorMarker As Boolean
    Dim bEllipseMarker As Boolean
    Dim bRegionOfInterest As Boolean
End Structure
Public Enum OpticalScalingMode
    Simple = 0
    Full = 1
End Enum
Public Enum OpticalScalingX
    Enlarged = 0
    Reduced = 1
    EnlargedX = 2
    ReducedX = 3
End Enum
Public Enum OpticalScalingY
    EnlargedY = 0
    ReducedY = 1
End Enum
