Partial Friend Class ProfileGraphTabPage
    Inherits CALVATRA.TwoDGraphTabPage

    Friend Event SettingsChanged()

    ''' <summary>
    ''' Graph whose axis flags the checkboxes write; only the constructor taking a graph sets it, so
    ''' the handlers need that constructor.
    ''' </summary>
    Private mBoss As CWAX2DGraph

    Friend Sub New(ByVal boss As CWAX2DGraph)
        Me.New()
        mBoss = boss
        mBossBase = boss
        Me.RadialCheckBox.Enabled = False
    End Sub
    '
    Private Sub XCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XCheckBox.CheckedChanged
        mBoss.AxisX = XCheckBox.Checked
        ' Checking X clears Major and Minor, and each box that actually changes runs its own
        ' handler first. For example, checking X while Major is set writes AxisMajor False, raises
        ' SettingsChanged and unzooms, then this handler does both again. Unchecking only clears
        ' the flag, so all four may end up unchecked.
        If mBoss.AxisX = True Then
            EllipseMajorCheckBox.Checked = False
            EllipseMinorCheckBox.Checked = False
        End If
        ' Listeners hear of the change before the zoom resets.
        RaiseEvent SettingsChanged()
        OnUnzoom()
    End Sub

    Private Sub YCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YCheckBox.CheckedChanged
        mBoss.AxisY = YCheckBox.Checked
        If mBoss.AxisY = True Then
            EllipseMajorCheckBox.Checked = False
            EllipseMinorCheckBox.Checked = False
        End If
        RaiseEvent SettingsChanged()
        OnUnzoom()
    End Sub

    Private Sub EllipseMajorCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EllipseMajorCheckBox.CheckedChanged
        mBoss.AxisMajor = EllipseMajorCheckBox.Checked
        ' An ellipse axis clears both X and Y, so the two pairs never show together.
        If mBoss.AxisMajor = True Then
            XCheckBox.Checked = False
            YCheckBox.Checked = False
        End If
        RaiseEvent SettingsChanged()
        OnUnzoom()

    End Sub

    Private Sub EllipseMinorCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EllipseMinorCheckBox.CheckedChanged
        mBoss.AxisMinor = EllipseMinorCheckBox.Checked
        If mBoss.AxisMinor = True Then
            XCheckBox.Checked = False
            YCheckBox.Checked = False
        End If
        RaiseEvent SettingsChanged()
        OnUnzoom()
    End Sub

    Private Sub HelpLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HelpLinkLabel.LinkClicked
        ' The help file is looked up in a Help folder beside the executable.
        System.Windows.Forms.Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath & "\Help\ProfileMouse.chm")
    End Sub

End Class
