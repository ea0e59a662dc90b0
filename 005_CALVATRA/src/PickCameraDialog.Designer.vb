Option Strict On

Partial Friend Class PickCameraDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents PickCameraOK As System.Windows.Forms.Button
    Friend WithEvents PickCameraCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PickCameraOdList As CALVATRA.DALDADEX.ODListControl.ODList
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PickCameraOK = New System.Windows.Forms.Button()
        Me.PickCameraCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PickCameraOdList = New CALVATRA.DALDADEX.ODListControl.ODList()
        Me.SuspendLayout()
        '
        'PickCameraOK
        '
        Me.PickCameraOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.PickCameraOK.Location = New System.Drawing.Point(240, 80)
        Me.PickCameraOK.Name = "PickCameraOK"
        Me.PickCameraOK.Size = New System.Drawing.Size(64, 20)
        Me.PickCameraOK.TabIndex = 2
        Me.PickCameraOK.Text = "OK"
        '
        'PickCameraCancel
        '
        Me.PickCameraCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.PickCameraCancel.Location = New System.Drawing.Point(320, 80)
        Me.PickCameraCancel.Name = "PickCameraCancel"
        Me.PickCameraCancel.Size = New System.Drawing.Size(64, 20)
        Me.PickCameraCancel.TabIndex = 3
        Me.PickCameraCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(21, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 12)
        Me.Label1.TabIndex = 3
        '
        'PickCameraOdList
        '
        Me.PickCameraOdList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.PickCameraOdList.Location = New System.Drawing.Point(32, 32)
        Me.PickCameraOdList.Name = "PickCameraOdList"
        Me.PickCameraOdList.Size = New System.Drawing.Size(328, 32)
        Me.PickCameraOdList.TabIndex = 1
        '
        'PickCameraDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 112)
        Me.ControlBox = False
        Me.Controls.Add(Me.PickCameraOdList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PickCameraCancel)
        Me.Controls.Add(Me.PickCameraOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PickCameraDialog"
        Me.Text = "Pick a Camera!"
        Me.ResumeLayout(False)

    End Sub

End Class
