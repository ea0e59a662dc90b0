Partial Class ControlPanel
    Inherits System.Windows.Forms.Form

#Region " Events "

    Friend Delegate Sub DefaultCursorMovedEventHandler(ByVal x As Double, ByVal y As Double, ByVal source As Object)
    Friend Delegate Sub RegionOfInterestChangedEventEventHandler()
    Friend Delegate Sub UnzoomEventEventHandler()
    Friend Delegate Sub CameraClosingEventHandler(ByVal cc As Object)

#End Region

#Region " Classes "
    Partial Friend Class RegionOfInterestClass

        Friend WriteOnly Property Bottom() As Double
            Set(ByVal Value As Double)
                ' Anchoring the region at its top-left before resizing makes the top edge the
                ' fixed reference for the new height.
                Dim roi As Aperture.ApertureBase = GetAperture(Nothing)
                roi.Anchor = Aperture.AnchorType.TopLeft

                ' Height is the top minus the new bottom, so the top lies above the bottom in
                ' these coordinates; for example, top 10 and bottom 4 give a height of 6.
                roi.Height = roi.Top - Value
                ' The centre Y entry is refreshed before the size entry, and each entry and its
                ' handler are touched only when the value actually differs.
                If mcp.ROICenterYDoubleTextBox.Value <> roi.Center.Y Then
                    mcp.ROICenterYDoubleTextBox.Value = roi.Center.Y
                    mcp.ROICenterYDoubleTextBox_ValueChanged(mcp.ROICenterYDoubleTextBox.Value)

                End If

                If mcp.ROISizeYDoubleTextBox.Value <> roi.Height Then
                    mcp.ROISizeYDoubleTextBox.Value = roi.Height
                    mcp.ROISizeYDoubleTextBox_ValueChanged(mcp.ROISizeYDoubleTextBox.Value)

                End If

            End Set
        End Property

        ''' <summary>
        ''' Moves the region by shifting only the centre entries and leaves the size entries alone;
        ''' a zero delta skips that axis and its handler entirely.
        ''' </summary>
        Friend Sub Offset(ByVal dX As Double, ByVal dY As Double)
            If dX <> 0 Then
                mcp.ROICenterXDoubleTextBox.Value += dX
                mcp.ROICenterXDoubleTextBox_ValueChanged(mcp.ROICenterXDoubleTextBox.Value)
            End If
            If dY <> 0 Then
                mcp.ROICenterYDoubleTextBox.Value += dY
                mcp.ROICenterYDoubleTextBox_ValueChanged(mcp.ROICenterYDoubleTextBox.Value)
            End If

        End Sub

    End Class

#End Region

#Region " Enums "
    ''' <summary>
    ''' Names the panel's tab pages.
    ''' </summary>
    Friend Enum TabPageType
        CameraFormatTabPage
        VideoTabPage
        CameraExposureTabPage
        NoiseTabPage
        RegionOfInterestTabPage
    End Enum
#End Region

End Class
