Option Strict Off
Option Explicit On
Friend Module RoiBoxMoves
    Friend Enum BorderMoveEnum
        Min = 0
        Max = 1
    End Enum

    ''' <summary>
    ''' For each axis it records whether the Min or Max border is meant and whether that axis moves,
    ''' along with the minimum sizes and the starting border coordinates.
    ''' </summary>
    Friend Structure BorderMove
        Dim XBorder As BorderMoveEnum
        Dim YBorder As BorderMoveEnum
        Dim bXMove As Boolean
        Dim bYMove As Boolean
        Dim nXMinSize As Integer
        Dim nYMinSize As Integer
        Dim nOriginXmin As Integer
        Dim nOriginXmax As Integer
        Dim nOriginYmin As Integer
        Dim nOriginYmax As Integer
    End Structure

    ''' <summary>
    ''' Holds a single Point; being a structure, every copy of it is independent.
    ''' </summary>
    Friend Structure BoxMove
        Dim PreviousPos As System.Drawing.Point
    End Structure
End Module
