Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' Displays one measurement region's results in labels laid out inside BeamGroupBox, and hands the
''' same formatted values to listeners as one log line.
''' </summary>
Friend Class BeamResultsPanel
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    ''' <summary>
    ''' Raised once at the end of each Update call with the whole semicolon-separated result line;
    ''' nothing is raised if a region call throws first.
    ''' </summary>
    Friend Event LogData(ByVal msg As String)
#End Region
#Region "StateVars"
    ''' <summary>
    ''' Backs SettablePercentOfPeak; it stays 0 until the property is set, so Update then measures
    ''' at 0% and logs the heading "00".
    ''' </summary>
    Private mSettablePercentOfPeak As Double
#End Region
#Region "Methods"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Redirects the caption to the group box, so setting the panel's Text replaces the designer's
    ''' "Beam 9" caption; the base Text is never touched.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Text = BeamGroupBox.Text
        End Get
        Set(ByVal NewValue As String)
            BeamGroupBox.Text = NewValue
        End Set
    End Property
    ''' <summary>
    ''' Setting this also relabels the last row with three significant digits, e.g. 50 gives "50% of
    ''' Peak" and 13.5335 gives "13.5% of Peak".
    ''' </summary>
    Friend Property SettablePercentOfPeak() As Double
        Get
            SettablePercentOfPeak = mSettablePercentOfPeak
        End Get
        Set(ByVal Value As Double)
            mSettablePercentOfPeak = Value
            PerCentLabel.Text = Value.ToString("g3") & "% of Peak"
        End Set
    End Property
    Friend Sub InitPack(ByVal tbl As Hashtable)
    End Sub
    Friend Sub InitUnpack(ByVal tbl As Hashtable)
    End Sub
    ''' <summary>
    ''' Overloads the parameterless Control.Update repaint. Each value is formatted once, and that
    ''' same string goes to its label and to the log line, so the two always agree. The line reads
    ''' TP=;PP=;CL=x,y;PL=x,y; then, for 4S, KE, 13 and the settable percent,
    ''' widthX,widthY,centerX,centerY;.
    ''' </summary>
    Friend Overridable Sub Update(ByVal region As Aperture.ApertureBase)
        Dim hdg, valstr As String
        Dim sb As StringBuilder = New StringBuilder
        Dim val As Double
        ' Scaled by 1000 before display under the "Total Power (mW)" heading; "g3" keeps three
        ' significant digits, e.g. 0.0123456 becomes 12.3.
        val = 1000 * region.GetTotalPower(0.007)
        valstr = val.ToString("g3")
        TotalPowerLabel.Text = valstr
        hdg = "TP"
        sb.Append(hdg & "=" & valstr & ";")
        ' Scaled by 100 for the W/cm^2 heading, also to three significant digits.
        val = 100 * region.GetPeakPowerDensity
        valstr = val.ToString("g3")
        PeakPowerDensityLabel.Text = valstr
        sb.Append("PP=" & valstr & ";")
        val = region.GetCentroidLocation(Axis.X, 0.007)
        ' Positions and widths use "f3", three fixed decimals, e.g. 1.5 shows as "1.500".
        valstr = val.ToString("f3")
        CentroidXLabel.Text = valstr
        hdg = "CL"
        sb.Append(hdg & "=" & valstr & ",")
        val = region.GetCentroidLocation(Axis.Y, 0.007)
        valstr = val.ToString("f3")
        CentroidYLabel.Text = valstr
        sb.Append(valstr & ";")
        val = region.GetPeakLocation(Axis.X)
        valstr = val.ToString("f3")
        PeakXLabel.Text = valstr
        hdg = "PL"
        sb.Append(hdg & "=" & valstr & ",")
        val = region.GetPeakLocation(Axis.Y)
        valstr = val.ToString("f3")
        PeakYLabel.Text = valstr
        sb.Append(valstr & ";")
        val = region.GetFourSigma(Axis.X, 0.007)
        valstr = val.ToString("f3")
        FourSigmaWidthXLabel.Text = valstr
        hdg = "4S"
        sb.Append(hdg & "=" & valstr & ",")
        val = region.GetFourSigma(Axis.Y, 0.007)
        valstr = val.ToString("f3")
        FourSigmaWidthYLabel.Text = valstr
        sb.Append(valstr & ",")
        ' The 4 Sigma centre columns show the region's Center rather than a centre computed by
        ' that method.
        val = region.Center.X
        valstr = val.ToString("f3")
        FourSigmaCenterXLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.Center.Y
        valstr = val.ToString("f3")
        FourSigmaCenterYLabel.Text = valstr
        sb.Append(valstr & ";")
        val = region.GetKnifeEdge(Axis.X, 0.007)
        valstr = val.ToString("f3")
        KnifeEdgeWidthXLabel.Text = valstr
        hdg = "KE"
        sb.Append(hdg & "=" & valstr & ",")
        val = region.GetKnifeEdge(Axis.Y, 0.007)
        valstr = val.ToString("f3")
        KnifeEdgeWidthYLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetKnifeEdgeCenter(Axis.X, 0.007)
        valstr = val.ToString("f3")
        KnifeEdgeCenterXLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetKnifeEdgeCenter(Axis.Y, 0.007)
        valstr = val.ToString("f3")
        KnifeEdgeCenterYLabel.Text = valstr
        sb.Append(valstr & ";")
        ' 13.5335 is the percentage behind the fixed "13.5% of Peak" row; its log heading is the
        ' literal "13".
        val = region.GetPercentOfPeak(13.5335, Axis.X)
        valstr = val.ToString("f3")
        ThirteenPerCentWidthXLabel.Text = valstr
        hdg = "13"
        sb.Append(hdg & "=" & valstr & ",")
        val = region.GetPercentOfPeak(13.5335, Axis.Y)
        valstr = val.ToString("f3")
        ThirteenPerCentWidthYLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetPercentOfPeakCenter(13.5335, Axis.X)
        valstr = val.ToString("f3")
        ThirteenPerCentCenterXLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetPercentOfPeakCenter(13.5335, Axis.Y)
        valstr = val.ToString("f3")
        ThirteenPerCentCenterYLabel.Text = valstr
        sb.Append(valstr & ";")
        val = region.GetPercentOfPeak(mSettablePercentOfPeak, Axis.X)
        valstr = val.ToString("f3")
        PerCentWidthXLabel.Text = valstr
        ' The heading is the settable percent formatted "00", so 50 gives "50=", 5 gives "05=" and
        ' 13.5 rounds to "14=". Unlike the other groups, hdg here already includes "=" and the
        ' value.
        hdg = mSettablePercentOfPeak.ToString("00") & "=" & valstr
        sb.Append(hdg & ",")
        val = region.GetPercentOfPeak(mSettablePercentOfPeak, Axis.Y)
        valstr = val.ToString("f3")
        PerCentWidthYLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetPercentOfPeakCenter(mSettablePercentOfPeak, Axis.X)
        valstr = val.ToString("f3")
        PerCentCenterXLabel.Text = valstr
        sb.Append(valstr & ",")
        val = region.GetPercentOfPeakCenter(mSettablePercentOfPeak, Axis.Y)
        valstr = val.ToString("f3")
        PerCentCenterYLabel.Text = valstr
        sb.Append(valstr & ";")
        RaiseEvent LogData(sb.ToString)
    End Sub

    ''' <summary>
    ''' The group box covers the whole 272 by 208 panel, so its clicks are re-raised as the panel's
    ''' own MouseDown for code that subscribes to the panel.
    ''' </summary>
    Private Sub BeamGroupBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BeamGroupBox.MouseDown
        OnMouseDown(e)
    End Sub
#End Region
End Class
