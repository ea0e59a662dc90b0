Partial Class CWAX3DGraph

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents AxCWGraph3D1 As AxCW3DGraphLib.AxCWGraph3D

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CWAX3DGraph))
        Me.AxCWGraph3D1 = New AxCW3DGraphLib.AxCWGraph3D
        CType(Me.AxCWGraph3D1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 346)
        Me.mSupervisor.Location = New System.Drawing.Point(44, 44)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'AxCWGraph3D1
        '
        Me.AxCWGraph3D1.Location = New System.Drawing.Point(0, 0)
        Me.AxCWGraph3D1.Name = "AxCWGraph3D1"
        Me.AxCWGraph3D1.OcxState = CType(resources.GetObject("AxCWGraph3D1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxCWGraph3D1.Size = New System.Drawing.Size(392, 366)
        Me.AxCWGraph3D1.TabIndex = 0
        '
        'CWAX3DGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 366)
        Me.Controls.Add(Me.AxCWGraph3D1)
        Me.Name = "CWAX3DGraph"
        Me.Text = "3D Display"
        CType(Me.AxCWGraph3D1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
