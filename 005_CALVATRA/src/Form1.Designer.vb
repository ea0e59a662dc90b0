Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        CloseAllCameras()

        ' Error logging is terminated by the ApplicationExit event handler OnApplicationExit

        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents MenuSource As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSourceOpen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpenCamera As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpenFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOpenDemo As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents StartToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents StopToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ZeroBackgroundToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RefreshCameraDriversMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents RegionOfInterestToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents AboutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents AlignToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents OptionsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuLoadSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MSquareToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuSaveSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuExit As System.Windows.Forms.MenuItem
    Friend WithEvents BeamWanderToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents GenerateReportMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents DoublepeakToolBarButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents ReportToolBarButton As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.StartToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.StopToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.ZeroBackgroundToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.BeamWanderToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.MSquareToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.ReportToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.RegionOfInterestToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.AlignToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.DoublepeakToolBarButton = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MenuSource = New System.Windows.Forms.MenuItem
        Me.MenuSourceOpen = New System.Windows.Forms.MenuItem
        Me.MenuOpenCamera = New System.Windows.Forms.MenuItem
        Me.MenuOpenFile = New System.Windows.Forms.MenuItem
        Me.MenuOpenDemo = New System.Windows.Forms.MenuItem
        Me.MenuClose = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuLoadSettings = New System.Windows.Forms.MenuItem
        Me.MenuSaveSettings = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.GenerateReportMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuExit = New System.Windows.Forms.MenuItem
        Me.ToolsMenuItem = New System.Windows.Forms.MenuItem
        Me.RefreshCameraDriversMenuItem = New System.Windows.Forms.MenuItem
        Me.OptionsMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.HelpMenuItem = New System.Windows.Forms.MenuItem
        Me.AboutMenuItem = New System.Windows.Forms.MenuItem
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.StartToolBarButton, Me.StopToolBarButton, Me.ZeroBackgroundToolBarButton, Me.BeamWanderToolBarButton, Me.MSquareToolBarButton, Me.ReportToolBarButton, Me.RegionOfInterestToolBarButton, Me.AlignToolBarButton, Me.DoublepeakToolBarButton})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1016, 36)
        Me.ToolBar1.TabIndex = 1
        '
        'StartToolBarButton
        '
        Me.StartToolBarButton.ImageIndex = 1
        Me.StartToolBarButton.ToolTipText = "Start Video Stream"
        '
        'StopToolBarButton
        '
        Me.StopToolBarButton.ImageIndex = 2
        Me.StopToolBarButton.ToolTipText = "Stop Video Stream"
        '
        'ZeroBackgroundToolBarButton
        '
        Me.ZeroBackgroundToolBarButton.ImageIndex = 0
        Me.ZeroBackgroundToolBarButton.ToolTipText = "Zero the Background"
        '
        'BeamWanderToolBarButton
        '
        Me.BeamWanderToolBarButton.ImageIndex = 3
        Me.BeamWanderToolBarButton.ToolTipText = "Add Beam Wander"
        '
        'MSquareToolBarButton
        '
        Me.MSquareToolBarButton.ImageIndex = 4
        Me.MSquareToolBarButton.ToolTipText = "Add MSquare"
        '
        'ReportToolBarButton
        '
        Me.ReportToolBarButton.ImageIndex = 5
        Me.ReportToolBarButton.ToolTipText = "Generate Report"
        '
        'RegionOfInterestToolBarButton
        '
        Me.RegionOfInterestToolBarButton.ImageIndex = 6
        Me.RegionOfInterestToolBarButton.ToolTipText = "Region of Interest Control"
        '
        'AlignToolBarButton
        '
        Me.AlignToolBarButton.ImageIndex = 7
        Me.AlignToolBarButton.ToolTipText = "Axis Alignment Control"
        '
        'DoublepeakToolBarButton
        '
        Me.DoublepeakToolBarButton.ImageIndex = 8
        Me.DoublepeakToolBarButton.ToolTipText = "Add Double Peak"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(22, 22)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MenuSource
        '
        Me.MenuSource.Index = 1
        Me.MenuSource.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSourceOpen, Me.MenuClose})
        Me.MenuSource.Text = "&Source"
        '
        'MenuSourceOpen
        '
        Me.MenuSourceOpen.Index = 0
        Me.MenuSourceOpen.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuOpenCamera, Me.MenuOpenFile, Me.MenuOpenDemo})
        Me.MenuSourceOpen.Text = "&Open"
        '
        'MenuOpenCamera
        '
        Me.MenuOpenCamera.Index = 0
        Me.MenuOpenCamera.Text = "&Camera"
        '
        'MenuOpenFile
        '
        Me.MenuOpenFile.Index = 1
        Me.MenuOpenFile.Text = "&File"
        '
        'MenuOpenDemo
        '
        Me.MenuOpenDemo.Index = 2
        Me.MenuOpenDemo.Text = "&Demo"
        '
        'MenuClose
        '
        Me.MenuClose.Index = 1
        Me.MenuClose.Text = "&Close"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 3
        Me.MenuItem1.MdiList = True
        Me.MenuItem1.Text = "&Window"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuSource, Me.ToolsMenuItem, Me.MenuItem1, Me.MenuItem2})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuLoadSettings, Me.MenuSaveSettings, Me.MenuItem3, Me.GenerateReportMenuItem, Me.MenuItem5, Me.MenuExit})
        Me.MenuFile.Text = "&File"
        '
        'MenuLoadSettings
        '
        Me.MenuLoadSettings.Index = 0
        Me.MenuLoadSettings.Text = "&Load settings..."
        '
        'MenuSaveSettings
        '
        Me.MenuSaveSettings.Index = 1
        Me.MenuSaveSettings.Text = "&Save settings to..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'GenerateReportMenuItem
        '
        Me.GenerateReportMenuItem.Index = 3
        Me.GenerateReportMenuItem.Text = "&Generate Report"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 4
        Me.MenuItem5.Text = "-"
        '
        'MenuExit
        '
        Me.MenuExit.Index = 5
        Me.MenuExit.Text = "E&xit"
        '
        'ToolsMenuItem
        '
        Me.ToolsMenuItem.Index = 2
        Me.ToolsMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RefreshCameraDriversMenuItem, Me.OptionsMenuItem})
        Me.ToolsMenuItem.Text = "&Tools"
        '
        'RefreshCameraDriversMenuItem
        '
        Me.RefreshCameraDriversMenuItem.Index = 0
        Me.RefreshCameraDriversMenuItem.Text = "Refresh Camera &Drivers"
        '
        'OptionsMenuItem
        '
        Me.OptionsMenuItem.Index = 1
        Me.OptionsMenuItem.Text = "&Options"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.HelpMenuItem, Me.AboutMenuItem})
        Me.MenuItem2.Text = "&Help"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Index = 0
        Me.HelpMenuItem.Shortcut = System.Windows.Forms.Shortcut.F1
        Me.HelpMenuItem.Text = "BeamStar &Help"
        '
        'AboutMenuItem
        '
        Me.AboutMenuItem.Index = 1
        Me.AboutMenuItem.Text = "&About BeamStar..."
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1016, 713)
        Me.Controls.Add(Me.ToolBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "BeamStar"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
