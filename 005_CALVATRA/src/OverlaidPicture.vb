#Region " Option Statements "

Option Strict On 
Option Explicit On

#End Region

#Region " Namespaces "

Imports System
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Collections
Imports System.Threading
Imports System.Runtime.InteropServices

#End Region

''' <summary>
''' A PictureBox that paints its image first and then the overlays: the coloured lines held in
''' mLine, then the ellipse, axes, centroid and peak markers, then distance lines, the preview line
''' and the yellow borders. The two default cursors are ordinary entries in mLine under the keys
''' "DefaultX" and "DefaultY", so they are painted by the same loop as any other line.
''' </summary>
Friend Class OverlaidPicture

#Region " Private Data Memebers "

	' Collection with Line's to draw
	Private mLine As SortedList = SortedList.Synchronized(New SortedList)

	' Collection with Pen's
	Private mPen As SortedList = _
			  SortedList.Synchronized(New SortedList(New ColorComparer))

	' Thread Safe
	Private mImageReaderWriterLock As New ReaderWriterLock

	' "LastUpdated" data member
	Private mLastUpdated As DateTime

	' "XDefaultCursor" and "YDefaultCursor" data members
	Private mXDefaultCursor As Double = Nothing
	''' <summary>
	''' Default cursor positions are in control pixels, or in stretched pixels when stretch zoom
	''' mode is on; both start at 0.
	''' </summary>
	Private mYDefaultCursor As Double = Nothing
	''' <summary>
	''' While this is True, mLine holds the "DefaultX" and "DefaultY" entries; only the
	''' ShowDefaultCursors setter adds or removes them, which keeps the flag and the list in step.
	''' </summary>
	Private mShowDefaultCursors As Boolean = False
	''' <summary>
	''' Drag flags set by a left mouse down within 5 pixels of a cursor and cleared on mouse up or
	''' mouse leave; both can be True when the click lands near the crossing point.
	''' </summary>
	Private mMoveXDefaultCursor As Boolean = False
	Private mMoveYDefaultCursor As Boolean = False

	' The Physical Size of each pixel (in mm)
	Private mPixelWidth As Double = 1.0
	''' <summary>
	''' Both pixel sizes stay 1.0 until an image is assigned through the Image property, which
	''' derives them from the image resolution.
	''' </summary>
	Private mPixelHeight As Double = 1.0

	''' <summary>
	''' Markers infos
	''' </summary>
	''' 
	Private mMarkers As New Marker
	''' <summary>
	''' Starts at the enum's zero value. Any value other than Manual makes every paint raise
	''' DefaultCursorMoved and stops mouse dragging of the cursors.
	''' </summary>
	Private mCursorAlignedTo As CursorAlignedEnum = Nothing
	''' <summary>
	''' Zoom thresholds used when drawing: above 100 the centroid and peak marks double in size,
	''' below 25 they shrink to 6; at 50 and above, and again at 125 and above, distance lines get
	''' thicker.
	''' </summary>
	Private mdZoomValue As Double

	''' <summary>
	''' Distance measuring variables
	''' </summary>
	Private mDistances As SortedList =
		SortedList.Synchronized(New SortedList)
	''' <summary>
	''' Set by AddDistanceCouple and cleared by RemoveAllDistanceCouple; OnPaint draws the stored
	''' distances only while it is True.
	''' </summary>
	Private mbDistanceOn As Boolean = False
	''' <summary>
	''' Counts up by one with each added couple and returns to 1 when all couples are removed.
	''' </summary>
	Private mnNextDistanceIndex As Integer = 1
	''' <summary>
	''' Guards mDistances and the distance flags. Every user waits at most 200 ms and skips its work
	''' if the mutex is not obtained.
	''' </summary>
	Private mDistancesMutex As New Mutex
	Private mPreviewLinePoint1 As Point = Nothing
	Private mPreviewLinePoint2 As Point = Nothing
	''' <summary>
	''' The dashed preview line is drawn while this is True; SetP2PPreviewLine turns it on and
	''' CancelP2PPreviewLine turns it off.
	''' </summary>
	Private mbPreviewDrawLine As Boolean = False
	Private mPreviewDrawLineColor As Color = Nothing

	''' <summary>
	''' Stretched zoom data members
	''' </summary>
	Private mStretchData As New StretchData

	''' <summary>
	''' Last ROI in virtual position
	''' </summary>
	Private mROIVirtualRect As Rectangle = Nothing
	''' <summary>
	''' When True, the region of interest border is drawn from mROIVirtualRect as given, with no
	''' stretch conversion, instead of from the marker position and size.
	''' </summary>
	Private mbROIVirtualMode As Boolean = False

#End Region

#Region " Public Events "

	' Local Event definitions
	Friend Event DefaultCursorMoved(ByVal x As Double, ByVal y As Double, ByVal source As OverlaidPicture)
	''' <summary>
	''' Raised from a left mouse down that grabs a cursor while the alignment is Manual.
	''' </summary>
	Friend Event UnzoomEvent()

#End Region

#Region " Constructors "
	'/// <summary>
	'/// Initializes a new instance of OverlaidPicture.
	'/// </summary>
	'/// <param name="Container"></param>
	Public Sub New(ByVal Container As IContainer)
		' MyClass.New runs this class's parameterless constructor, so InitializeComponent has run
		' before the control is added to the container.
		MyClass.New()
		' Adding the control to the container makes the container dispose it along with its other
		' components.
		Container.Add(Me)
	End Sub
	'/// <summary>
	'/// Initializes a new instance of OverlaidPicture.
	'/// </summary>
	Public Sub New()
		InitializeComponent()
	End Sub
#End Region

#Region " Picture_Overlaid Public Properties "

	''' <summary>
	''' Callers set this time. MoveHorizontalCursor and MoveVerticalCursor repaint only when more
	''' than 0.1 seconds have passed since it.
	''' </summary>
	Friend Property LastUpdated() As DateTime
		Get
			Return mLastUpdated
		End Get

		Set(ByVal Value As DateTime)
			mLastUpdated = Value
		End Set
	End Property

	''' <summary>
	''' Always returns 0, as does YOffCenter.
	''' </summary>
	Friend ReadOnly Property XOffCenter() As Double
		Get
			Return 0
		End Get
	End Property

	Friend ReadOnly Property YOffCenter() As Double
		Get
			Return 0
		End Get
	End Property

	''' <summary>
	''' Hides the base Image property so that assigning an image also updates the physical pixel
	''' size.
	''' </summary>
	Public Overloads Property Image() As Image
		Get
			Return MyBase.Image
		End Get
		Set(ByVal Value As Image)
			Try
				' Assigning Nothing clears the image but keeps the previous pixel sizes.
				If Not Information.IsNothing(Value) Then
					' Resolution is in dots per inch and an inch is 25.4 mm; for example, a 96 dpi
					' image gives 25.4 / 96 ≈ 0.2646 mm per pixel.
					mPixelWidth = 25.4 / Value.HorizontalResolution
					mPixelHeight = 25.4 / Value.VerticalResolution
				End If

				MyBase.Image = Value

			Catch Ex As Exception
				' Errors are only logged, never rethrown. If the resolution read fails, the base
				' image is left unchanged.
				If LogErrors And LogExceptions Then
					LogExceptionToErrorLog(Ex, Me, "Image")
				End If
			End Try
		End Set
	End Property

	Friend ReadOnly Property PixelWidth() As Double
		Get
			Return mPixelWidth
		End Get
	End Property

	Friend ReadOnly Property PixelHeight() As Double
		Get
			Return mPixelHeight
		End Get
	End Property

	Friend Property XDefaultCursor() As Double
		Get
			Return mXDefaultCursor
		End Get
		Set(ByVal Value As Double)
			' Assigning the current value does nothing and causes no repaint.
			If Value <> mXDefaultCursor Then

				Dim dValue As Double = Value

				' Outside stretch zoom mode, the value is clamped to the columns 0 to Width - 1.
				' For example, with Width 640, a value of 700 is stored as 639. In stretch mode
				' the value is stored unclamped.
				If Not mStretchData.mStretchZoomModeOn Then
					If dValue < 0 Then dValue = 0
					If dValue > Width - 1 Then dValue = Width - 1
				End If

				mXDefaultCursor = dValue

				' Move cursor
				If mShowDefaultCursors Then
					' CType from Double to Integer rounds half to even, so 2.5 becomes 2 and 3.5
					' becomes 4.
					MoveVerticalCursor(CType(dValue, Integer))
				End If
			End If
		End Set
	End Property

	Friend Property YDefaultCursor() As Double
		Get
			Return mYDefaultCursor
		End Get
		Set(ByVal Value As Double)
			' Same rules as XDefaultCursor, clamped to the rows 0 to Height - 1 and moving the
			' horizontal line.
			If Value <> mYDefaultCursor Then

				Dim dValue As Double = Value

				If Not mStretchData.mStretchZoomModeOn Then
					If dValue < 0 Then dValue = 0
					If dValue > Height - 1 Then dValue = Height - 1
				End If

				mYDefaultCursor = dValue

				' Move cursor
				If mShowDefaultCursors Then
					MoveHorizontalCursor(CType(dValue, Integer))
				End If
			End If
		End Set
	End Property

	Friend Property ShowDefaultCursors() As Boolean
		Get
			Return mShowDefaultCursors
		End Get
		Set(ByVal Value As Boolean)
			' Xor makes the setter act only on a real change. This matters because
			' AddDefaultCursors uses SortedList.Add, which throws if the keys are already present.
			If Value Xor mShowDefaultCursors Then
				If Value Then
					' The lines must exist before they are moved. The Move methods look the
					' entries up by key and then place them at the stored positions.
					AddDefaultCursors()
					MoveHorizontalCursor(CType(mYDefaultCursor, Integer))
					MoveVerticalCursor(CType(mXDefaultCursor, Integer))
				Else
					RemoveDefaultCursors()
				End If

				mShowDefaultCursors = Value
			End If
		End Set
	End Property

	Friend WriteOnly Property CursorAlignedTo() As Integer
		Set(ByVal Value As Integer)
			' Any integer is accepted and cast to the enum without a range check.
			mCursorAlignedTo = CType(Value, CursorAlignedEnum)
		End Set
	End Property

	Friend ReadOnly Property CursorIsMoving() As Boolean
		Get
			' True during a mouse drag of either cursor.
			Return mMoveXDefaultCursor Or mMoveYDefaultCursor
		End Get
	End Property

	''' <summary>
	''' Write-only; the value is read only by the drawing methods, at their zoom thresholds.
	''' </summary>
	Friend WriteOnly Property ZoomValue() As Double
		Set(ByVal Value As Double)
			mdZoomValue = Value
		End Set
	End Property

	Friend WriteOnly Property PeakPosition() As Aperture.DPoint
		Set(ByVal Value As Aperture.DPoint)
			mMarkers.Peak.Position = Value
		End Set
	End Property

	Friend WriteOnly Property PeakMarkerOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.Peak.bMarkerOn = Value
		End Set
	End Property

	Friend WriteOnly Property PeakBorderOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.Peak.bBorderOn = Value
		End Set
	End Property

	Friend WriteOnly Property PeakBorderHeight() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Peak.BorderHeight = Value
		End Set
	End Property

	Friend WriteOnly Property PeakBorderWidth() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Peak.BorderWidth = Value
		End Set
	End Property

	''' <summary>
	''' Centre of the region of interest border; DrawBorder centres the rectangle on this point.
	''' </summary>
	Friend Property RegionOfInterestPosition() As Aperture.DPoint
		Get
			Return mMarkers.RegionOfInterest.Position
		End Get
		Set(ByVal Value As Aperture.DPoint)
			mMarkers.RegionOfInterest.Position = Value
		End Set
	End Property

	Friend WriteOnly Property RegionOfInterestBorderOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.RegionOfInterest.bBorderOn = Value
		End Set
	End Property

	Friend Property RegionOfInterestBorderHeight() As Integer
		Get
			Return mMarkers.RegionOfInterest.BorderHeight
		End Get
		Set(ByVal Value As Integer)
			mMarkers.RegionOfInterest.BorderHeight = Value
		End Set
	End Property

	Friend Property RegionOfInterestBorderWidth() As Integer
		Get
			Return mMarkers.RegionOfInterest.BorderWidth
		End Get
		Set(ByVal Value As Integer)
			mMarkers.RegionOfInterest.BorderWidth = Value
		End Set
	End Property

	''' <summary>
	''' Used as the full width of the ellipse, which is centred on the centroid position.
	''' </summary>
	Friend WriteOnly Property EllipseWidth() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Ellipse.BorderWidth = Value
		End Set
	End Property

	Friend WriteOnly Property EllipseHeight() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Ellipse.BorderHeight = Value
		End Set
	End Property

	Friend WriteOnly Property EllipseMarkerOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.Ellipse.bMarkerOn = Value
		End Set
	End Property

	Friend WriteOnly Property MajorMinorMarkerOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.MajorMinor.bMarkerOn = Value
		End Set
	End Property

	''' <summary>
	''' Shared by the ellipse and the axes; both drawing methods negate and scale it before passing
	''' it to RotateTransform.
	''' </summary>
	Friend WriteOnly Property MajorMinorMarkerAngle() As Double
		Set(ByVal Value As Double)
			mMarkers.MajorMinorAngle = Value
		End Set
	End Property

	''' <summary>
	''' The centroid position is also the centre of the ellipse and of the axis lines.
	''' </summary>
	Friend WriteOnly Property CentroidPosition() As Aperture.DPoint
		Set(ByVal Value As Aperture.DPoint)
			mMarkers.Centroid.Position = Value
		End Set
	End Property

	Friend WriteOnly Property CentroidMarkerOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.Centroid.bMarkerOn = Value
		End Set
	End Property

	Friend WriteOnly Property CentroidBorderOn() As Boolean
		Set(ByVal Value As Boolean)
			mMarkers.Centroid.bBorderOn = Value
		End Set
	End Property

	Friend WriteOnly Property CentroidBorderHeight() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Centroid.BorderHeight = Value
		End Set
	End Property

	Friend WriteOnly Property CentroidBorderWidth() As Integer
		Set(ByVal Value As Integer)
			mMarkers.Centroid.BorderWidth = Value
		End Set
	End Property

	''' <summary>
	''' When on, marker positions and sizes pass through ConvertPixelPosToStretched and
	''' ConvertValueToStretched, and the cursor setters stop clamping.
	''' </summary>
	Friend WriteOnly Property StrechZoomMode() As Boolean
		Set(ByVal Value As Boolean)
			mStretchData.mStretchZoomModeOn = Value
		End Set
	End Property

	''' <summary>
	''' The image pixel that maps to the stretched origin; it is subtracted before scaling.
	''' </summary>
	Friend WriteOnly Property StretchRectOrigin() As Aperture.DPoint
		Set(ByVal Value As Aperture.DPoint)
			mStretchData.mStretchRectOrigin = Value
		End Set
	End Property

	Friend Property StretchFactor() As Double
		Get
			Return mStretchData.mdStretchFactor
		End Get
		Set(ByVal Value As Double)
			mStretchData.mdStretchFactor = Value
		End Set
	End Property

	''' <summary>
	''' Drawn as is, in control coordinates.
	''' </summary>
	Friend WriteOnly Property ROIVirtualRect() As Rectangle
		Set(ByVal Value As Rectangle)
			mROIVirtualRect = Value
		End Set
	End Property

	Friend WriteOnly Property ROIVirtualMode() As Boolean
		Set(ByVal Value As Boolean)
			mbROIVirtualMode = Value
		End Set
	End Property

#End Region


#Region " Picture_Overlaid Public Methods "

  '/// <param name="millisecondsTimeout"></param>
	Friend Sub AcquireReaderLock(ByVal millisecondsTimeout As Integer)
		' Callers must pair each acquire with a release on the same thread. ReaderWriterLock
		' throws ApplicationException if the timeout expires. OnPaint itself never takes this
		' lock.
		mImageReaderWriterLock.AcquireReaderLock(millisecondsTimeout)
	End Sub

	Friend Sub ReleaseReaderLock()
		mImageReaderWriterLock.ReleaseReaderLock()
	End Sub

  '/// <param name="millisecondsTimeout"></param>
	Friend Sub AcquireWriterLock(ByVal millisecondsTimeout As Integer)
		' Writer access excludes all readers until ReleaseWriterLock is called.
		mImageReaderWriterLock.AcquireWriterLock(millisecondsTimeout)
	End Sub

	Friend Sub ReleaseWriterLock()
		mImageReaderWriterLock.ReleaseWriterLock()
	End Sub

#End Region


#Region " Picture_Overlaid Private Methods "

  '/// <param name="toY"></param>
  Private Sub MoveHorizontalCursor(ByVal toY As Integer)

    ' The entry is read, changed and stored back under the same key, so the list holds the new
    ' row. The entry must exist, which AddDefaultCursors ensures.
    Dim theLine As Line = CType(mLine.Item("DefaultY"), Line)

    theLine.P1.Y = toY
    theLine.P2.Y = toY

    mLine.Item("DefaultY") = theLine

    ' Throttles repaints during rapid moves. If the last update was 0.1 seconds ago or less, the
    ' line moves in the list but shows only at the next paint.
    If (Now.Subtract(mLastUpdated).TotalSeconds > 0.1) Then Invalidate()

  End Sub

  '/// <param name="toX"></param>
  Private Sub MoveVerticalCursor(ByVal toX As Integer)

    Dim theLine As Line = CType(mLine.Item("DefaultX"), Line)

    theLine.P1.X = toX
    theLine.P2.X = toX

    mLine.Item("DefaultX") = theLine

    If (Now.Subtract(mLastUpdated).TotalSeconds > 0.1) Then Invalidate()

  End Sub

  Private Sub AddDefaultCursors()

		Dim P1 As Point = New Point
		Dim P2 As Point = New Point

		P1.X = 0
		' The line spans the control's width at the time it is added; SizeChanged re-adds both
		' lines so they follow a resize.
		P2.X = Width - 1

		P1.Y = CType(mYDefaultCursor, Integer)
		P2.Y = CType(mYDefaultCursor, Integer)

		' These key names are the ones the Move methods and RemoveDefaultCursors look up.
		mLine.Add("DefaultY", New Line(P1, P2))

		P1.X = CType(mXDefaultCursor, Integer)
		P2.X = CType(mXDefaultCursor, Integer)

		P1.Y = 0
		P2.Y = Height - 1

		mLine.Add("DefaultX", New Line(P1, P2))

	End Sub

	Private Sub RemoveDefaultCursors()

		' SortedList.Remove ignores a missing key, so removing twice does not throw.
		mLine.Remove("DefaultX")
		mLine.Remove("DefaultY")

  End Sub

#End Region


#Region " Picture_Overlaid PictureBox Event Handlers "
  '/// <param name="pe"></param>
	Protected Overrides Sub OnPaint(ByVal pe As PaintEventArgs)
		Try
			' If the base paint fails, none of the overlays are drawn for this paint.
			MyBase.OnPaint(pe)
		Catch Ex As Exception
      If LogErrors And LogExceptions Then
        LogExceptionToErrorLog(Ex, Me, "OnPaint 0")
      End If
			Return
		End Try

		Dim g As System.Drawing.Graphics = pe.Graphics

		Try

      ' Enumerating the synchronized list while another thread changes it throws
      ' InvalidOperationException. The outer Catch logs it, the remaining lines are skipped, and
      ' the markers below are still drawn.
      For Each entry As DictionaryEntry In mLine

        Dim theLine As Line = CType(entry.Value, Line)

        Dim theColor As Color = theLine.Color

        Dim contains As Boolean

        Try
          ' Lookups go through ColorComparer, so the pen pool is keyed by colour.
          contains = mPen.Contains(theColor)
        Catch ioException As InvalidOperationException
          If LogErrors And LogExceptions Then
            LogExceptionToErrorLog(ioException, Me, "OnPaint 3")
          End If
        End Try

        Dim thePen As Pen

        If contains Then
					' Pens of width 1 are created once per colour and reused on later paints.
					thePen = CType(mPen.Item(theColor), Pen) ' get it from the pool
				Else
          ' create a new one and add it to the pool
					thePen = New Pen(theColor, 1)
          mPen.Add(theColor, thePen)
        End If

        g.DrawLine(thePen, theLine.P1, theLine.P2)

      Next

		Catch Ex As Exception
      If LogErrors And LogExceptions Then
        LogExceptionToErrorLog(Ex, Me, "OnPaint 4")
      End If
		End Try

		Try

    ' Drawing order sets stacking: the ellipse and axes first, then the centroid and peak marks,
    ' the distances, the preview line and finally the borders, each painted over the earlier ones.
    If mMarkers.Ellipse.bMarkerOn Then
      DrawEllipseMarker(g)
    End If

    If mMarkers.MajorMinor.bMarkerOn Then
      DrawMajorMinorMarker(g)
    End If

    If mMarkers.Centroid.bMarkerOn Then
      DrawCentroidMarker(g)
    End If

    If mMarkers.Peak.bMarkerOn Then
      DrawPeakMarker(g)
    End If

		If mbDistanceOn Then
			DrawP2PDistances(g)
		End If

		If mbPreviewDrawLine Then
			DrawP2PDistancesPreviewLine(g)
		End If

		If mMarkers.Centroid.bBorderOn Then
      DrawBorder(g, mMarkers.Centroid)
		End If

		If mMarkers.Peak.bBorderOn Then
      DrawBorder(g, mMarkers.Peak)
		End If

		If mMarkers.RegionOfInterest.bBorderOn Then
			If mbROIVirtualMode Then
				DrawVirtualBorder(g, mROIVirtualRect)
			Else
				DrawBorder(g, mMarkers.RegionOfInterest)
			End If
		End If

		' While the cursors are aligned to something other than Manual, listeners get the current
		' positions on every paint.
		If mCursorAlignedTo <> CursorAlignedEnum.Manual Then
			RaiseEvent DefaultCursorMoved(mXDefaultCursor, mYDefaultCursor, Me)
		End If

		Catch Ex As Exception
      If LogErrors And LogExceptions Then
        LogExceptionToErrorLog(Ex, Me, "OnPaint 6")
      End If
		End Try

	End Sub

	' <param name="g"></param>
	Protected Sub DrawEllipseMarker(ByVal g As Graphics)

		' RotateTransform takes degrees. The negative factor turns the rotation opposite to the
		' sign of MajorMinorAngle.
		Dim ang As Double = -57.29577951308232# * mMarkers.MajorMinorAngle

		Dim penEllipse As New System.Drawing.Pen(Color.Beige, 2)
		Dim P As New Aperture.DPoint

		P = mMarkers.Centroid.Position.CopyTo

		penEllipse.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot


		Dim actualWidth As Integer = mMarkers.Ellipse.BorderWidth
		Dim actualHeight As Integer = mMarkers.Ellipse.BorderHeight

		If mStretchData.mStretchZoomModeOn Then
			ConvertPixelPosToStretched(P, P)

			actualWidth = CInt(ConvertValueToStretched(actualWidth))
			actualHeight = CInt(ConvertValueToStretched(actualHeight))
		End If

		' Half the size, negated, so the ellipse is centred on the translated origin. For example,
		' a width of 40 gives -20, and a width of 41 gives -20.5, which rounds to -20.
		Dim ulx As Integer = CInt((0 - actualWidth) / 2)
		Dim uly As Integer = CInt((0 - actualHeight) / 2)

		Dim ptX As Single = CSng(P.X)
		Dim ptY As Single = CSng(P.Y)

		' Translating before rotating makes the ellipse turn about the centroid. ResetTransform
		' then clears every transform on the Graphics for the drawing that follows.
		g.TranslateTransform(ptX, ptY)
		g.RotateTransform(CSng(ang))
		g.DrawEllipse(penEllipse, ulx, uly, actualWidth, actualHeight)
		g.ResetTransform()
		penEllipse.Dispose()

	End Sub

	' <param name="g"></param>
	Protected Sub DrawMajorMinorMarker(ByVal g As Graphics)

		Dim ang As Double = -57.29577951308232# * mMarkers.MajorMinorAngle

		Dim theLine As Line
		' Width + Height is at least the control's diagonal, so axes from any point inside reach
		' the edges at any angle. For example, 640×480 gives 1120 against a diagonal of 800.
		Dim length As Integer = Me.Width + Me.Height

		Dim penAxes As New System.Drawing.Pen(Color.Beige, 2)
		Dim PEllipse As New Aperture.DPoint

		' draw axis of ellipse
		penAxes.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

		PEllipse = mMarkers.Centroid.Position.CopyTo

		If mStretchData.mStretchZoomModeOn Then
			ConvertPixelPosToStretched(PEllipse, PEllipse)
		End If

		Dim ptX As Single = CSng(PEllipse.X)
		Dim ptY As Single = CSng(PEllipse.Y)

		g.TranslateTransform(ptX, ptY)
		g.RotateTransform(CSng(ang))

		If mStretchData.mStretchZoomModeOn Then
			length = CInt(ConvertValueToStretched(length))
		End If

		' The first line runs along the rotated x axis through the centroid, and the second along
		' the rotated y axis.
		theLine.P1.X = 0 - length
		theLine.P1.Y = 0
		theLine.P2.X = length
		theLine.P2.Y = 0
		g.DrawLine(penAxes, theLine.P1, theLine.P2)

		theLine.P1.X = 0
		theLine.P1.Y = 0 - length
		theLine.P2.X = 0
		theLine.P2.Y = length
		g.DrawLine(penAxes, theLine.P1, theLine.P2)

		g.ResetTransform()
		penAxes.Dispose()

	End Sub

	''' <param name="g"></param>
	Protected Sub DrawCentroidMarker(ByVal g As Graphics)

		' Half the arm length of the X mark in pixels.
		Dim WXLarge As Integer = 8

    '// draw centroid
    Dim P As New Aperture.DPoint

    P = mMarkers.Centroid.Position.CopyTo

    If mStretchData.mStretchZoomModeOn Then
			ConvertPixelPosToStretched(P, P)
    End If

    ' Increase the size if under low zoom factor
    If mdZoomValue > 100 Then
      WXLarge = 2 * WXLarge
		ElseIf mdZoomValue < 25 Then
      WXLarge = 6
		End If

		Dim theLine As Line

		If mMarkers.Centroid.bMarkerOn Then
			Dim penBlack3Pxl As New System.Drawing.Pen(Color.Black, 2)

			' Two diagonals through P form an X that spans 2 × WXLarge in each direction.
			theLine.P1.X = CType(P.X - WXLarge, Integer)
			theLine.P1.Y = CType(P.Y - WXLarge, Integer)
			theLine.P2.X = CType(P.X + WXLarge, Integer)
			theLine.P2.Y = CType(P.Y + WXLarge, Integer)
			g.DrawLine(penBlack3Pxl, theLine.P1, theLine.P2)

			theLine.P1.X = CType(P.X + WXLarge, Integer)
			theLine.P1.Y = CType(P.Y - WXLarge, Integer)
			theLine.P2.X = CType(P.X - WXLarge, Integer)
			theLine.P2.Y = CType(P.Y + WXLarge, Integer)
			g.DrawLine(penBlack3Pxl, theLine.P1, theLine.P2)
			penBlack3Pxl.Dispose()
		End If

	End Sub

	''' <param name="g"></param>
	Protected Sub DrawPeakMarker(ByVal g As Graphics)

		Dim WXLarge As Integer = 8

		'// draw peak
		Dim P As New Aperture.DPoint

		P = mMarkers.Peak.Position.CopyTo

		If mStretchData.mStretchZoomModeOn Then
			ConvertPixelPosToStretched(P, P)
		End If

		' Increase the size if under low zoom factor
		If mdZoomValue > 100 Then
			WXLarge = 2 * WXLarge
		ElseIf mdZoomValue < 25 Then
			WXLarge = 6
		End If

		Dim theLine As Line

		If mMarkers.Peak.bMarkerOn Then
			Dim penBlack3Pxl As New System.Drawing.Pen(Color.Black, 2)

			' A horizontal and a vertical stroke form a plus sign, which sets the peak apart from
			' the centroid's X.
			theLine.P1.X = CType(P.X - WXLarge, Integer)
			theLine.P1.Y = CType(P.Y, Integer)
			theLine.P2.X = CType(P.X + WXLarge, Integer)
			theLine.P2.Y = CType(P.Y, Integer)
			g.DrawLine(penBlack3Pxl, theLine.P1, theLine.P2)

			theLine.P1.X = CType(P.X, Integer)
			theLine.P1.Y = CType(P.Y - WXLarge, Integer)
			theLine.P2.X = CType(P.X, Integer)
			theLine.P2.Y = CType(P.Y + WXLarge, Integer)

			g.DrawLine(penBlack3Pxl, theLine.P1, theLine.P2)
			penBlack3Pxl.Dispose()
		End If

	End Sub

	''' <param name="g"></param>
	''' <param name="marker"></param>
	Protected Sub DrawBorder(ByVal g As Graphics, ByVal marker As SingleMarker)

		' The pen is yellow and 2 pixels wide, whatever its name suggests.
		Dim penYellow1Pxl As New System.Drawing.Pen(Color.Yellow, 2)
    Dim P As New Aperture.DPoint
		P = marker.Position.CopyTo()

		Dim actualWidth As Integer = marker.BorderWidth
		Dim actualHeight As Integer = marker.BorderHeight

		If mStretchData.mStretchZoomModeOn Then
			ConvertPixelPosToStretched(P, P)

			actualWidth = CInt(ConvertValueToStretched(actualWidth))
			actualHeight = CInt(ConvertValueToStretched(actualHeight))
    End If

		' The rectangle is centred on the position. For example, P.X = 100 with a width of 30
		' gives a left edge of 85.
		Dim ulx As Integer = CType(P.X - actualWidth / 2, Integer)
		Dim uly As Integer = CType(P.Y - actualHeight / 2, Integer)

		g.DrawRectangle(penYellow1Pxl, ulx, uly, actualWidth, actualHeight)
		penYellow1Pxl.Dispose()
	End Sub

	''' <param name="g"></param>
	''' <param name="rect"></param>
	Protected Sub DrawVirtualBorder(ByVal g As Graphics, ByVal rect As Rectangle)
		Dim penYellow1Pxl As New System.Drawing.Pen(Color.Yellow, 2)
		' No stretch conversion is applied here.
		g.DrawRectangle(penYellow1Pxl, rect)
		penYellow1Pxl.Dispose()
	End Sub

	''' <param name="g"></param>
	Protected Sub DrawP2PDistances(ByVal g As Graphics)

		Dim fontSize As Integer
		Dim fontHeightSize As Integer
		Dim penWidth As Integer = 1
		Dim item As Integer = 0

		' Below zoom 50, pen width 1 and font size 10; from 50 upward, width 2 and size 14; from
		' 125 upward, width 3 and size 14.
		fontHeightSize = 10

		If mdZoomValue >= 125 Then
			penWidth = 3
			fontHeightSize = 14
		ElseIf mdZoomValue >= 50 Then
			penWidth = 2
			fontHeightSize = 14
		End If
		fontSize = CInt(fontHeightSize)

		If Not mbDistanceOn Then
			Return
		End If

		' If the mutex is not obtained within 200 ms, nothing is drawn and the wait may be logged.
		If Not mDistancesMutex.WaitOne(200, False) Then
			If LogErrors And LogMutexWaits Then
				LogGotMutexToErrorLog("mDistancesMutex", True, Me, "DrawP2PDistances")
			End If

			Return
		End If

		Dim drawFont As Font = New Font("Arial", fontSize)

		' SortedList orders entries by key, so the labels 1, 2, 3 follow ascending key order, not
		' the order in which couples were added.
		For item = 0 To mDistances.Count - 1
			Dim value As Object
			Dim distanceValue As Distance

			Dim couple As Line
			Dim tmpPen As System.Drawing.Pen

			Try
				value = mDistances.GetByIndex(item)
				distanceValue = CType(value, Distance)

				' Stored points are drawn as they are, with no stretch conversion.
				tmpPen = New System.Drawing.Pen(distanceValue.Color, penWidth)

				couple.P1.X = distanceValue.P1.X
				couple.P1.Y = distanceValue.P1.Y
				couple.P2.X = distanceValue.P2.X
				couple.P2.Y = distanceValue.P2.Y

				g.DrawLine(tmpPen, couple.P1, couple.P2)
				tmpPen.Dispose()

				Dim drawBrush As New SolidBrush(distanceValue.Color)

				Dim Xtextpos As Integer
				Dim Ytextpos As Integer

				Xtextpos = couple.P1.X
				Ytextpos = couple.P1.Y

				If Not mStretchData.mStretchZoomModeOn Then
					' Keeps the label inside the control. For example, with Width 640 and P1.X =
					' 635 the label starts at 628; with Height 480 and font size 14, any y of 463
					' or more becomes 463.
					If Xtextpos >= Width - 12 Then
						Xtextpos = Width - 12
					End If

					If Ytextpos >= Height - fontHeightSize - 3 Then
						Ytextpos = Height - fontHeightSize - 3
					End If
				End If

				g.DrawString((item + 1).ToString(), drawFont, drawBrush, Xtextpos, Ytextpos)
				drawBrush.Dispose()

			Catch InvalidCastEx As InvalidCastException
        If LogErrors And LogExceptions Then
          LogExceptionToErrorLog(InvalidCastEx, Me, "DrawP2PDistances 1")
        End If
				mDistancesMutex.ReleaseMutex()
				drawFont.Dispose()
				Return
			Catch Ex As Exception
        If LogErrors And LogExceptions Then
          LogExceptionToErrorLog(Ex, Me, "DrawP2PDistances 2")
        End If
        If ShowDialogOnError Then
          MessageBox.Show(Ex.Message)
        End If
				mDistancesMutex.ReleaseMutex()
				drawFont.Dispose()
				Return
			End Try
		Next

		mDistancesMutex.ReleaseMutex()
		drawFont.Dispose()

	End Sub

	Protected Sub DrawP2PDistancesPreviewLine(ByVal g As Graphics)

		Dim couple As Line

		Dim penWidth As Integer = 1

		' Same zoom thresholds as the distance lines, so the preview matches their thickness.
		If mdZoomValue >= 125 Then
			penWidth = 3
		ElseIf mdZoomValue >= 50 Then
			penWidth = 2
		End If

		Dim thePen As System.Drawing.Pen
		thePen = New System.Drawing.Pen(mPreviewDrawLineColor, penWidth)
		thePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

		' The preview points are in control coordinates, as passed to SetP2PPreviewLine.
		couple.P1 = mPreviewLinePoint1
		couple.P2 = mPreviewLinePoint2

		g.DrawLine(thePen, couple.P1, couple.P2)
		thePen.Dispose()

	End Sub

	''' <summary>
	''' Sets both points and the colour, turns the preview on and repaints.
	''' </summary>
	Friend Sub SetP2PPreviewLine(ByVal point1 As Point, ByVal point2 As Point, ByVal linecolor As Color)

		mPreviewLinePoint1 = point1
		mPreviewLinePoint2 = point2
		mbPreviewDrawLine = True
		mPreviewDrawLineColor = linecolor

		Invalidate()
	End Sub

	''' <summary>
	''' Moves only the first point; the second point, the colour and the on flag stay as they were.
	''' </summary>
	Friend Sub UpdateP2PPreviewLineFirstPoint(ByVal point1 As Point)
		mPreviewLinePoint1 = point1

		Invalidate()
	End Sub

	Friend Sub CancelP2PPreviewLine()
		mbPreviewDrawLine = False

		Invalidate()
	End Sub

	''' <summary>
	''' The value is the sort key; SortedList.Add throws ArgumentException if a couple with the same
	''' value is already stored.
	''' </summary>
	Friend Sub AddDistanceCouple(ByVal value As Integer, ByVal point1 As Point, ByVal point2 As Point, ByVal linecolor As Color)
		Dim coupleValue As Distance = New Distance(value, point1, point2, linecolor)

		If Not mDistancesMutex.WaitOne(200, False) Then
			If LogErrors And LogMutexWaits Then
				LogGotMutexToErrorLog("mDistancesMutex", True, Me, "AddDistanceCouple")
			End If

			Return
		End If
		mDistances.Add(value, coupleValue)
		mbDistanceOn = True
		mnNextDistanceIndex += 1
		' The next preview line takes the colour of the couple just added.
		mPreviewDrawLineColor = coupleValue.Color
		mDistancesMutex.ReleaseMutex()
	End Sub

	Friend Sub RemoveAllDistanceCouple()

		If Not mDistancesMutex.WaitOne(200, False) Then
			If LogErrors And LogMutexWaits Then
				LogGotMutexToErrorLog("mDistancesMutex", True, Me, "RemoveAllDistanceCouple")
			End If

			Return
		End If
		mbDistanceOn = False
		mDistances.Clear()
		mnNextDistanceIndex = 1
		mDistancesMutex.ReleaseMutex()
	End Sub

#Region " Default Cursor Events "

  Private Sub OverlaidPicture_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
      Handles MyBase.MouseDown

		' A click within 5 pixels grabs a cursor. For example, with the vertical cursor at x =
		' 100, a click at x = 103 grabs it and one at x = 105 does not.
		If mShowDefaultCursors And e.Button = System.Windows.Forms.MouseButtons.Left Then

			If Math.Abs(e.X - mXDefaultCursor) < 5 Then
				mMoveXDefaultCursor = True
			End If
			If Math.Abs(e.Y - mYDefaultCursor) < 5 Then
				mMoveYDefaultCursor = True
			End If

			' Grabbing a cursor in Manual mode asks listeners to unzoom.
			If mCursorAlignedTo = CursorAlignedEnum.Manual And _
				(mMoveXDefaultCursor Or mMoveYDefaultCursor) Then
				RaiseEvent UnzoomEvent()
			End If
		End If

  End Sub

  Private Sub OverlaidPicture_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.MouseLeave

		mMoveXDefaultCursor = False
		mMoveYDefaultCursor = False

	End Sub

  Private Sub OverlaidPicture_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
      Handles MyBase.MouseMove

		' Cursors can be dragged only in Manual mode.
		If mCursorAlignedTo <> CursorAlignedEnum.Manual Then
			Return
		End If
		' The bounds test keeps dragged cursors inside the control, so the fields are written
		' directly without the setter's clamping.
		If mShowDefaultCursors And e.Button = System.Windows.Forms.MouseButtons.Left And e.X >= 0 And e.Y >= 0 And e.X < Width And e.Y < Height Then
			If mMoveXDefaultCursor And mMoveYDefaultCursor Then
				mXDefaultCursor = e.X
				MoveVerticalCursor(CType(mXDefaultCursor, Integer))

				mYDefaultCursor = e.Y
				MoveHorizontalCursor(CType(mYDefaultCursor, Integer))

				RaiseEvent DefaultCursorMoved(mXDefaultCursor, mYDefaultCursor, Me)
			ElseIf mMoveXDefaultCursor Then
				mXDefaultCursor = e.X
				MoveVerticalCursor(CType(mXDefaultCursor, Integer))

				RaiseEvent DefaultCursorMoved(mXDefaultCursor, mYDefaultCursor, Me)
			ElseIf mMoveYDefaultCursor Then
				mYDefaultCursor = e.Y
				MoveHorizontalCursor(CType(mYDefaultCursor, Integer))

				RaiseEvent DefaultCursorMoved(mXDefaultCursor, mYDefaultCursor, Me)
			End If

		End If

  End Sub

  Private Sub OverlaidPicture_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
      Handles MyBase.MouseUp

		If e.Button = System.Windows.Forms.MouseButtons.Left Then
			mMoveXDefaultCursor = False
			mMoveYDefaultCursor = False
		End If

  End Sub

  Private Sub OverlaidPicture_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.SizeChanged

    ' Turning the cursors off and on again rebuilds both lines at the new Width and Height and
    ' puts them back at the stored positions.
    If (mShowDefaultCursors) Then
      ShowDefaultCursors = False
      ShowDefaultCursors = True
    End If

  End Sub

  ''' <summary>
  ''' Maps an image pixel to the centre of its enlarged block. With origin (10, 20), factor 4 and
  ''' point (12, 25): X = 2 × 4 + 2 = 10 and Y = 5 × 4 + 2 = 22.
  ''' </summary>
  Private Sub ConvertPixelPosToStretched(ByVal P1 As Aperture.DPoint, ByRef P2 As Aperture.DPoint)
    P2.X = (P1.X - mStretchData.mStretchRectOrigin.X) * mStretchData.mdStretchFactor + _
      (mStretchData.mdStretchFactor / 2)
    P2.Y = (P1.Y - mStretchData.mStretchRectOrigin.Y) * mStretchData.mdStretchFactor + _
      (mStretchData.mdStretchFactor / 2)
  End Sub

  ''' <summary>
  ''' Sizes scale linearly without the half-pixel offset; for example, 30 with factor 4 gives 120.
  ''' </summary>
  Private Function ConvertValueToStretched(ByVal dValue As Double) As Double
    Dim dValueStretched As Double = dValue * mStretchData.mdStretchFactor
    Return dValueStretched
  End Function

#End Region

#End Region

End Class
