Partial Class CWAX2DGraph
    Inherits Display

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents AxCWGraph1 As AxCWUIControlsLib.AxCWGraph

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CWAX2DGraph))
        Me.AxCWGraph1 = New AxCWUIControlsLib.AxCWGraph
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mSupervisor
        '
        Me.mSupervisor.ClientSize = New System.Drawing.Size(296, 346)
        Me.mSupervisor.Location = New System.Drawing.Point(176, 176)
        Me.mSupervisor.Name = "mSupervisor"
        '
        'AxCWGraph1
        '
        Me.AxCWGraph1.Location = New System.Drawing.Point(0, 0)
        Me.AxCWGraph1.Name = "AxCWGraph1"
        Me.AxCWGraph1.OcxState = CType(resources.GetObject("AxCWGraph1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxCWGraph1.Size = New System.Drawing.Size(312, 206)
        Me.AxCWGraph1.TabIndex = 3
        '
        'CWAX2DGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(312, 206)
        Me.Controls.Add(Me.AxCWGraph1)
        Me.Name = "CWAX2DGraph"
        Me.Text = "TwoDGraph"
        CType(Me.AxCWGraph1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
