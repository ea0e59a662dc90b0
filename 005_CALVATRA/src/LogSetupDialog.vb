Imports System.IO

''' <summary>
''' Lets the caller preset a log file path and file filter, shows that path on a label, and lets the
''' user choose a new path through a save dialog. Two path fields are kept: one for the preset or
''' accepted path and one for the pending choice. Browse updates the pending one, and OK copies it
''' over and reads the freeze checkbox back into the flag. Set StrFilter, SelectedFile and
''' mbShowFreezeCheckbox before the form is shown, because Browse and OnLoad read them only then.
''' </summary>
Public Class LogSetupDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Holds the path last assigned through SelectedFile or accepted with OK, while the field below
    ''' holds the pending choice from Browse.
    ''' </summary>
    Private mstrFullPathFileName As String
    Private mstrNewFullPathFileName As String
    Private mStrFilter As String
    Private mbFreezeWhenFinished As Boolean

    Public Property FreezeWhenFinished() As Boolean
        Get
            Return mbFreezeWhenFinished
        End Get
        Set(ByVal Value As Boolean)
            mbFreezeWhenFinished = Value
            ' Pushing the value into the checkbox makes the dialog open with it; the field is read
            ' back from the checkbox only on OK.
            Me.FreezeCheckBox.Checked = mbFreezeWhenFinished
        End Set
    End Property
    Public Property SelectedFile() As String
        Get
            ' Returns the pending path, which Browse changes as soon as the save dialog returns
            ' OK, whatever button later closes this form.
            Return mstrNewFullPathFileName
        End Get
        Set(ByVal Value As String)
            '   display selected file name on Dialog
            mstrFullPathFileName = Value
            mstrNewFullPathFileName = Value
            DisplayFileNameLabel.Text = mstrFullPathFileName
        End Set
    End Property
    Public WriteOnly Property StrFilter() As String
        Set(ByVal Value As String)
            mStrFilter = Value
        End Set
    End Property

    Public WriteOnly Property DisableSelect() As Boolean
        Set(ByVal Value As Boolean)
            ' Only True has an effect, so controls once disabled stay disabled for this instance;
            ' Cancel is left enabled.
            If Value = True Then
                Me.BrowseButton.Enabled = False
                Me.OKButton.Enabled = False
                Me.FreezeCheckBox.Enabled = False
                Me.WarningLabel.Visible = True
            End If
        End Set
    End Property

    Private Sub BrowseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim LogFileDialog As SaveFileDialog = Nothing

        Try
            LogFileDialog = New SaveFileDialog
            ' The save dialog starts in the Logs folder beside the executable, with the pending
            ' path preset as its file name.
            LogFileDialog.InitialDirectory = System.Windows.Forms.Application.StartupPath & "\Logs"
            ' FilterIndex 1 selects the first filter pair of the string set through StrFilter.
            LogFileDialog.Filter = mStrFilter
            LogFileDialog.FilterIndex = 1
            LogFileDialog.FileName = mstrNewFullPathFileName
            If (LogFileDialog.ShowDialog() = DialogResult.OK) Then
                mstrNewFullPathFileName = LogFileDialog.FileName
                ' display selected file name on Dialog
                DisplayFileNameLabel.Text = mstrNewFullPathFileName
            End If
        Catch ex As IOException
            ' IO errors are shown to the user; any other exception is only logged.
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "BrowseButton_Click 0")
            End If
            MessageBox.Show(ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "BrowseButton_Click 1")
            End If
        Finally
            If LogFileDialog IsNot Nothing Then
                LogFileDialog.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The designer gives OKButton DialogResult OK, so the form closes after this handler commits
    ''' the values.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        mstrFullPathFileName = mstrNewFullPathFileName
        mbFreezeWhenFinished = FreezeCheckBox.Checked
    End Sub

    ''' <summary>
    ''' Must be set before the form loads, since OnLoad copies it to the checkbox's visibility,
    ''' which the designer starts as hidden.
    ''' </summary>
    Public mbShowFreezeCheckbox As Boolean = False
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Me.FreezeCheckBox.Visible = mbShowFreezeCheckbox
    End Sub
End Class
