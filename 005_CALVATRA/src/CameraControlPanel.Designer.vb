<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CameraControlPanel
    Inherits CALVATRA.ControlPanel

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TimerRestoreExtTrig As System.Windows.Forms.Timer
    Friend WithEvents RateTimer As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TimerRestoreExtTrig = New System.Windows.Forms.Timer(Me.components)
        Me.RateTimer = New System.Windows.Forms.Timer(Me.components)
        '
        'mAddDlg
        '
        Me.mAddDlg.Location = New System.Drawing.Point(110, 110)
        Me.mAddDlg.Name = "mAddDlg"
        '
        'TimerRestoreExtTrig
        '
        Me.TimerRestoreExtTrig.Interval = 1000
        '
        'RateTimer
        '
        Me.RateTimer.Interval = 1000
        '
        'CameraControlPanel
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 368)
        Me.Name = "CameraControlPanel"

    End Sub

End Class
