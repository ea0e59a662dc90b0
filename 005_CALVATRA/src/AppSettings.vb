Option Strict Off
Option Explicit On
Imports oobsclassbc201
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Drawing

#Region " ColorComparer "
''' <summary>
''' Orders Color values by their signed ToArgb integer for non-generic sorting. Because the alpha
''' byte is the high byte, fully opaque colours come out negative. For example, White (FFFFFFFF) is
''' -1 and sorts before Transparent (00FFFFFF), which is 16777215.
''' </summary>
Friend Class ColorComparer
    Implements System.Collections.IComparer
#Region "IComparer"
    ''' <summary>
    ''' This comparer allows comparing two colors so that they can be sorted
    ''' by their ARGB value
    ''' </summary>
    ''' <param name="x"> First color to compare</param>
    ''' <param name="y"> Second color to compare</param>
    ''' <returns>
    '''   Less Than 0 : X less than y
    '''           0    : x Equals y
    '''     Greater than 0 : x is greater than y
    ''' </returns>
    ''' <remarks></remarks>
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
                            Implements System.Collections.IComparer.Compare
    
        ' Both arguments must be boxed Color values; any other type makes CType throw
        ' InvalidCastException.
        Dim firstColor As Color = CType(x, Color)
        Dim secondColor As Color = CType(y, Color)
        Dim firstColorValue As Integer = firstColor.ToArgb()
        Dim SecondColorValue As Integer = secondColor.ToArgb()
        ' Colours with the same ARGB value return 0, whether or not they are named.
        If firstColorValue = SecondColorValue Then
            Compare = 0
        ElseIf firstColorValue < SecondColorValue Then
            Compare = -1
        Else
            Compare = 1
        End If

    End Function
#End Region

End Class

#End Region

#Region " Helper Structs"

#Region " StretchData "
''' <summary> A class to keep data needed to stretch an image</summary>
Friend Class StretchData
    ''' <summary>
    ''' Off until something turns stretch mode on.
    ''' </summary>
    Public mStretchZoomModeOn As Boolean = False ' in stretch mode
    ''' <summary>
    ''' Created with the object, so the field is never Nothing when a StretchData is first used.
    ''' </summary>
    Public mStretchRectOrigin As Aperture.DPoint = New Aperture.DPoint ' beginning of rectangle to be stretched
    ''' <summary>
    ''' Starts at 0.0 and holds no useful factor until it is assigned.
    ''' </summary>
    Public mdStretchFactor As Double
End Class
#End Region

#Region " Line "
''' <summary>
''' A set Of values Of 2 points And a color
''' </summary>
''' <remarks></remarks>
Friend Structure Line

    ''' <summary>
    ''' The two endpoints, in the same coordinate space as the caller's drawing.
    ''' </summary>
    Public P1, P2 As Point
    Public Color As Color

#Region " Line (Point p1, Point p2) "
    ''' <summary>
    ''' Create a new line From 2 points
    ''' </summary>
    ''' <param name="point1"></param>
    ''' <param name="point2"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal point1 As Point, ByVal point2 As Point)

        ' Delegates to the three-argument constructor, so a line built from points alone is always
        ' white.
        Me.New(point1, point2, Drawing.Color.White)

    End Sub
#End Region

#Region " Line (Point p1, Point p1, Color col) "
    ''' <summary>
    ''' Create a New line From 2 points And a color
    ''' </summary>
    ''' <param name="point1"></param>
    ''' <param name="point2"></param>
    ''' <param name="col"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal point1 As Point, ByVal point2 As Point, ByVal col As Color)

        ' Starts from all-default field values before each member is assigned.
        Me.New()
        Me.P1 = point1
        Me.P2 = point2
        Me.Color = col

    End Sub
#End Region

End Structure
#End Region

#Region " Distance "
''' <summary>
''' A set Of values Of 2 points,a color and number (length of line)
''' </summary>
''' <remarks></remarks>
Friend Structure Distance

    Public P1, P2 As Point
    ''' <summary>
    ''' Kept exactly as passed to the constructor. It is never computed from P1 and P2, so the
    ''' caller must keep it consistent with them.
    ''' </summary>
    Public nNumber As Integer
    Public Color As Color

#Region " Distance "
    ''' <summary>
    ''' The number comes first, before the points and the colour.
    ''' </summary>
    Public Sub New(ByVal value As Integer, ByVal point1 As Point, ByVal point2 As Point, ByVal linecolor As Color)
        Me.New()
        P1 = point1
        P2 = point2
        nNumber = value
        Color = linecolor
    End Sub
#End Region
End Structure
#End Region

#End Region
