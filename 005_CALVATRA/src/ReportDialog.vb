Option Strict Off
Option Explicit On 
''' <summary>
''' The caller sets ReportSettings and ViewGeneratedReport before showing the dialog so the controls
''' reflect them, then reads those properties and Notes after an OK result; Cancel copies nothing
''' back from the controls.
''' </summary>
Public Class ReportDialog
    Inherits System.Windows.Forms.Form

    Private mReportSettings As Report.strcReportSettings
    Private mbViewGeneratedReport As Boolean
    ''' <summary>
    ''' Stays Nothing until OK is clicked, because only the OK handler assigns it from the text box.
    ''' </summary>
    Private mstrNotes As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Friend Property ReportSettings() As Report.strcReportSettings
        Get
            ReportSettings = mReportSettings
        End Get
        Set(ByVal Value As Report.strcReportSettings)
            mReportSettings = Value
            ' Any report type other than Full selects Pass/Fail, so an unrecognised value is
            ' shown as Pass/Fail.
            If mReportSettings.ReportType = Report.ReportTypeEnum.Full Then
                FullRadioButton.Checked = True
            Else
                PassFailRadioButton.Checked = True
            End If
            ' Any format other than text or graphic falls through to Mixed, matching the fallback
            ' in the OK handler.
            If mReportSettings.ReportFormat = Report.ReportFormatEnum.Text Then
                TextOnlyRadioButton.Checked = True
            ElseIf mReportSettings.ReportFormat = Report.ReportFormatEnum.Graphic Then
                GraphicOnlyRadioButton.Checked = True
            Else
                MixedRadioButton.Checked = True
            End If

            If mReportSettings.bIncludeCameraSettings = True Then
                InclCameraSettingsCheckBox.Checked = True
            Else
                InclCameraSettingsCheckBox.Checked = False
            End If

        End Set
    End Property

    Friend Property ViewGeneratedReport() As Boolean
        Get
            ViewGeneratedReport = mbViewGeneratedReport
        End Get
        Set(ByVal Value As Boolean)
            ' Only the stored flag and the check box change here; a user's later toggle reaches
            ' the field only through the OK handler.
            mbViewGeneratedReport = Value
            If mbViewGeneratedReport = True Then
                ViewGenReportCheckBox.Checked = True
            Else
                ViewGenReportCheckBox.Checked = False
            End If
        End Set
    End Property

    Friend ReadOnly Property Notes() As String
        Get
            Notes = mstrNotes
        End Get
    End Property

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)

        ' Puts the cursor in the notes box so the operator can type a note at once.
        Me.ActiveControl = NotesTextBox

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' The note is taken as typed, with no trimming, so an empty box gives an empty string.
        mstrNotes = NotesTextBox.Text

        If FullRadioButton.Checked = True Then
            mReportSettings.ReportType = Report.ReportTypeEnum.Full
        Else
            mReportSettings.ReportType = Report.ReportTypeEnum.Pass_Fail
        End If

        ' The order matches the setter, so settings that are loaded and then confirmed unchanged
        ' come back with the same format.
        If TextOnlyRadioButton.Checked = True Then
            mReportSettings.ReportFormat = Report.ReportFormatEnum.Text
        ElseIf GraphicOnlyRadioButton.Checked = True Then
            mReportSettings.ReportFormat = Report.ReportFormatEnum.Graphic
        Else
            mReportSettings.ReportFormat = Report.ReportFormatEnum.Mixed
        End If

        If InclCameraSettingsCheckBox.Checked = True Then
            mReportSettings.bIncludeCameraSettings = True
        Else
            mReportSettings.bIncludeCameraSettings = False
        End If

        If ViewGenReportCheckBox.Checked = True Then
            mbViewGeneratedReport = True
        Else
            mbViewGeneratedReport = False
        End If

    End Sub
End Class
