Option Strict On
Option Explicit On 
Imports System.Windows.Forms
Imports System.Diagnostics

Public Class AboutBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must run after InitializeComponent, because VersionLabel is created there. It replaces
        ' the designer's placeholder text "BeamStar" with the full version string.
        NewInitialization()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub NewInitialization()
        Dim myAssembly As System.Reflection.Assembly
        myAssembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim myAssemblyName As System.Reflection.AssemblyName
        myAssemblyName = myAssembly.GetName
        Dim myVersion As System.Version
        myVersion = myAssemblyName.Version
        VersionLabel.Text = "BeamStar  Version " & _
        myVersion.Major.ToString & _
        "." & myVersion.Minor.ToString("d2") & _
        "    Build " & myVersion.Build.ToString
    End Sub
    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Hands the address string to Process.Start, then marks the first link area as visited so
        ' it is drawn in the visited colour.
        System.Diagnostics.Process.Start("www.vendor.example")
        LinkLabel1.Links.Item(0).Visited = True
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Opens the download page the same way as the web link.
        System.Diagnostics.Process.Start("www.vendor.example/laser/download/softwares/beam_profiler_download.htm")
        LinkLabel2.Links.Item(0).Visited = True
    End Sub

End Class
