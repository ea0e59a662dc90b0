' --------------------------------------------------------------------------------
' 
' Notes on the sample region, used in all modules to specify the region over which
' to perform measurements and display results.
' 
' The sample region's Height is defined as Top - Bottom and its Width as Right - Left.
' The anchor point determines which coordinates change when the Height or Width is
' set: with the TopLeft anchor the Bottom (or the Right) is changed; with the Center
' anchor both sides move so that the center of the region stays fixed.
' 
' --------------------------------------------------------------------------------

Module Aperture

    Const MAXVALUE As Double = 1000

    Friend Enum AnchorType
        TopLeft
        Center
    End Enum

    ''' <summary>
    ''' Implements a 2-dimensional point using Double precision coordinates.
    ''' </summary>
    Friend Class DPoint
        ' This should probably be implemented as a strucutre. Also, note that there is
        ' a very similar structure in the Video module, "IPoint". Being in separate
        ' modules, I can't figure out how to share them, and I think it may actually
        ' be "good" to separate the IP layer from the application layer.
        Private mX As Double
        Private mY As Double
        Friend Sub New()
        End Sub
        Friend Sub New(ByVal xValue As Double, ByVal yValue As Double)
            X = xValue
            Y = yValue
        End Sub
        Friend Property X() As Double
            Get
                Return mX
            End Get
            Set(ByVal Value As Double)
                mX = Value
            End Set
        End Property
        Friend Property Y() As Double
            Get
                Return mY
            End Get
            Set(ByVal Value As Double)
                mY = Value
            End Set
        End Property
        Friend Function CopyTo() As DPoint
            Return New DPoint(Me.X, Me.Y)
        End Function
    End Class

    Friend MustInherit Class ApertureBase
        Implements ISampleSpace

        Friend Sub New(Optional ByVal f As Video.VideoFrame = Nothing)
            mframe = f
        End Sub

        Protected mleftX As Double = -MAXVALUE
        Protected mtopY As Double = MAXVALUE
        Protected mrightX As Double = MAXVALUE
        Protected mbottomY As Double = -MAXVALUE
        Protected manchor As AnchorType = AnchorType.TopLeft
        Protected mframe As Video.VideoFrame

        ' The left coordinate of the region
        Friend Overridable Property Left() As Double
            Get
                Return mleftX
            End Get
            Set(ByVal Value As Double)
                mleftX = Value
            End Set
        End Property

        ' The top coordinate of the region
        Friend Overridable Property Top() As Double
            Get
                Return mtopY
            End Get
            Set(ByVal Value As Double)
                mtopY = Value
            End Set
        End Property

        ' The width of the region
        Friend MustOverride Property Width() As Double

        ' The height of the region
        Friend MustOverride Property Height() As Double

        ' The anchor point of the region. The anchor point dictates how
        ' the region is enlarged or shrunk. With the Top Left anchor,
        ' the Height and Width take care of themselves since the region
        ' being enlarged or shrunk is from the Top Left. In the Centroid
        ' anchor, when the height or width are changed, the corresponding
        ' Top and Left coordinates are shifted. So, if you increase the
        ' width, the Left is shifted half the old width to the left.
        ' Thus the centroid of the square is kept fixed.
        Friend Property Anchor() As AnchorType
            Get
                Return manchor
            End Get
            Set(ByVal Value As AnchorType)
                manchor = Value
            End Set
        End Property

        ' The Centroid
        ' Setting the centroid sets the anchor point to the center
        Friend MustOverride Property Center() As DPoint

        ' The Top Left coordinate of the region
        Friend Overridable Property Location() As DPoint
            Get
                Return New DPoint(Left, Top)
            End Get
            Set(ByVal Value As DPoint)
                Left = Value.X
                Top = Value.Y
            End Set
        End Property

        ' Measurements over the region
        Friend MustOverride Function GetPeakLocation(ByVal axis As Axis) As Double
        Friend MustOverride Function GetCentroidLocation(ByVal axis As Axis, ByVal threshold As Double) As Double
        Friend MustOverride Function GetTotalPower(ByVal threshold As Double) As Double
        Friend MustOverride Function GetPeakPowerDensity() As Double
        Friend MustOverride Function GetFourSigma(ByVal axis As Axis, ByVal threshold As Double) As Double
        Friend MustOverride Function GetKnifeEdge(ByVal axis As Axis, ByVal threshold As Double) As Double
        Friend MustOverride Function GetKnifeEdgeCenter(ByVal axis As Axis, ByVal threshold As Double) As Double
        Friend MustOverride Function GetPercentOfPeak(ByVal percent As Double, ByVal axis As Axis) As Double
        Friend MustOverride Function GetPercentOfPeakCenter(ByVal percent As Double, ByVal axis As Axis) As Double
        Friend MustOverride Function GetBeamWidth(ByVal axis As Axis, ByVal threshold As Double) As Double
        Friend MustOverride Function GetAzimuthAngle(ByVal threshold As Double) As Double
        Friend MustOverride Function Get2DPeakToAverage() As Double
        Friend MustOverride Function GetEllipticity(ByVal aligned As AxisAligned, ByVal thresholdFraction As Double) As Double
        Friend MustOverride Function GetTwoDTopHat(ByVal threshold As Double) As Video.TwoDTopHatResults
        Friend MustOverride Function GetTwoDGaussian(ByVal axis As Axis, ByVal threshold As Double) As Video.TwoDGaussianResults
        Friend MustOverride Function GetOneDGaussian(ByVal dProfile(,) As Double, ByVal axis As Axis, ByVal profile As ProfileType, ByVal offx As Double, ByVal offy As Double, ByVal modulation_type As ModulationTypeEnum, ByVal dCursorPosition As Double, ByVal bSubstractBaseline As Boolean) As Video.OneDGaussianResults
        Friend MustOverride ReadOnly Property PeakPosition() As Video.IPoint
        Friend MustOverride Function GetLineProfile(ByVal axis As Axis, ByRef offsetX As Double, ByRef offsetY As Double) As Double(,)
        Friend MustOverride Function GetMajorMinorLineProfile() As Double(,)
        Friend MustOverride Function GetXYLineProfile(ByRef offsetX As Double, ByRef offsetY As Double) As Double(,)
        Friend MustOverride Function GetSumProfile(ByVal axis As Axis) As Double(,)

    End Class

    Friend Class RectangleAperture
        Inherits ApertureBase

        Friend Sub New(Optional ByVal f As Video.VideoFrame = Nothing)
            MyBase.New(f)
        End Sub

        Friend Sub New(ByVal f As Video.VideoFrame, ByVal leftX As Double, ByVal topY As Double, ByVal side As Double)
            MyBase.New()
            mframe = f
            mleftX = leftX
            mtopY = topY
            If side < 0 Then side = -side
            mrightX = mleftX + side
            mbottomY = mtopY - side
        End Sub


        ' This can be used to get the centroid
        ' Setting the centroid of an aperture automatically sets its anchor point to the center.
        Friend Overrides Property Center() As DPoint
            Get
                Return New DPoint((mleftX + mrightX) / 2, (mtopY + mbottomY) / 2)
            End Get
            Set(ByVal Value As DPoint)
                Dim loc As New DPoint(Value.X - (Me.Width / 2), Value.Y + (Me.Height / 2))

                ' Set the location
                Me.Location = loc
                ' With centroid as the center, the center locaiton will remain fixed for any
                ' height or width variations.
                Me.Anchor = AnchorType.Center

            End Set
        End Property

        Friend Overloads Overrides Property Location() As DPoint
            Get
                Return MyBase.Location
            End Get
            Set(ByVal Value As DPoint)
                Left = Value.X
                Top = Value.Y
            End Set
        End Property

        ' The Left coordinate of the region
        Friend Overloads Overrides Property Left() As Double
            Get
                Return mleftX
            End Get
            Set(ByVal Value As Double)
                mrightX = Value + Width
                MyBase.Left = Value
            End Set
        End Property

        ' The Top coordinate of the region
        Friend Overloads Overrides Property Top() As Double
            Get
                Return mtopY
            End Get
            Set(ByVal Value As Double)
                mbottomY = Value - Height
                MyBase.Top = Value
            End Set
        End Property

        ' The width of the region
        Friend Overloads Overrides Property Width() As Double
            Get
                Return mrightX - mleftX
            End Get
            Set(ByVal Value As Double)
                If Value < 0 Then Value = -Value
                Select Case manchor
                    Case AnchorType.TopLeft
                        mrightX = mleftX + Value
                    Case AnchorType.Center
                        ' Keep the centroid point unchanged and expand
                        ' equally to both sides.
                        Dim c As DPoint = Me.Center
                        mleftX = c.X - Value / 2
                        mrightX = c.X + Value / 2
                End Select
            End Set
        End Property

        ' The height of the region
        Friend Overloads Overrides Property Height() As Double
            Get
                Return mtopY - mbottomY
            End Get
            Set(ByVal Value As Double)
                If Value < 0 Then Value = -Value
                Select Case manchor
                    Case AnchorType.TopLeft
                        mbottomY = mtopY - Value
                    Case AnchorType.Center
                        ' Keep the centroid unchanged and expand equally
                        ' upward and downward.
                        Dim c As DPoint = Me.Center
                        mtopY = c.Y + Value / 2
                        mbottomY = c.Y - Value / 2
                End Select
            End Set
        End Property


        Friend Overrides Function GetPeakLocation(ByVal axis As Axis) As Double
            Return mframe.GetPeakLocation(axis, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetCentroidLocation(ByVal axis As Axis, ByVal threshold As Double) As Double
            Return mframe.GetCentroidLocation(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetTotalPower(ByVal threshold As Double) As Double
            Return mframe.GetTotalPower(threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetPeakPowerDensity() As Double
            Return mframe.GetPeakPowerDensity(mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetFourSigma(ByVal axis As Axis, ByVal threshold As Double) As Double
            Return mframe.GetFourSigma(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetKnifeEdge(ByVal axis As Axis, ByVal threshold As Double) As Double
            Return mframe.GetKnifeEdge(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetKnifeEdgeCenter(ByVal axis As Axis, ByVal threshold As Double) As Double
            Return mframe.GetKnifeEdgeCenter(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetPercentOfPeak(ByVal percent As Double, ByVal axis As Axis) As Double
            Return mframe.GetPercentOfPeak(percent, axis, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetPercentOfPeakCenter(ByVal percent As Double, ByVal axis As Axis) As Double
            Return mframe.GetPercentOfPeakCenter(percent, axis, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetBeamWidth(ByVal axis As Axis, ByVal threshold As Double) As Double
            Return mframe.GetBeamWidth(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetAzimuthAngle(ByVal threshold As Double) As Double
            Return mframe.GetAzimuthAngle(threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function Get2DPeakToAverage() As Double
            Return mframe.Get2DPeakToAverage(mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetEllipticity(ByVal aligned As AxisAligned, ByVal thresholdFraction As Double) As Double
            Return mframe.GetEllipticity(aligned, thresholdFraction, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetTwoDTopHat(ByVal threshold As Double) As Video.TwoDTopHatResults
            Return mframe.GetTwoDTopHat(threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetTwoDGaussian(ByVal axis As Axis, ByVal threshold As Double) As Video.TwoDGaussianResults
            Return mframe.GetTwoDGaussian(axis, threshold, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetOneDGaussian(ByVal dProfile(,) As Double, ByVal axis As Axis, ByVal profile As ProfileType, ByVal offx As Double, ByVal offy As Double, ByVal modulation_type As ModulationTypeEnum, ByVal dCursorPosition As Double, ByVal bSubstractBaseline As Boolean) As Video.OneDGaussianResults
            Return mframe.GetOneDGaussian(dProfile, axis, profile, offx, offy, modulation_type, dCursorPosition, bSubstractBaseline, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides ReadOnly Property PeakPosition() As Video.IPoint
            Get
                Return mframe.PointPeakPosition(mleftX, mtopY, mrightX, mbottomY)
            End Get
        End Property

        Friend Overrides Function GetLineProfile(ByVal axis As Axis, ByRef offsetX As Double, ByRef offsetY As Double) As Double(,)
            Return mframe.GetLineProfile(axis, offsetX, offsetY, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetMajorMinorLineProfile() As Double(,)
            Return mframe.GetMajorMinorLineProfile(mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetXYLineProfile(ByRef offsetX As Double, ByRef offsetY As Double) As Double(,)
            Return mframe.GetXYLineProfile(offsetX, offsetY, mleftX, mtopY, mrightX, mbottomY)
        End Function

        Friend Overrides Function GetSumProfile(ByVal axis As Axis) As Double(,)
            Return mframe.GetSumProfile(axis, mleftX, mtopY, mrightX, mbottomY)
        End Function

    End Class

End Module
