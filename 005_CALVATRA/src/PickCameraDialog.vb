Option Strict On

Imports CALVATRA.Video

Partial Friend Class PickCameraDialog

    ''' <summary>
    ''' Shows the cameras from a caller-supplied sorted list, sized to fit, and stores the key of
    ''' the chosen entry in Selected for the caller to read after the dialog closes. Items must be
    ''' set before the form is shown, since the Load handler reads mItems (under Mono a dialog shown
    ''' during the main window's first paint is never activated). Clicking OK and double-clicking the
    ''' list both go through GetSelection.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' Class to pick a camera from a list
    ' Klunky user interface design

    Private mItems As Collections.SortedList
    Private mSelected As UInt32

    ' Set the items to be displayed
    Friend WriteOnly Property Items() As Collections.SortedList
        Set(ByVal Value As Collections.SortedList)
            mItems = Value
        End Set
    End Property

    Friend ReadOnly Property Selected() As UInt32
        Get
            Selected = mSelected
        End Get
    End Property

    Private Sub GetSelection()
        ' Determine which camera the user selected
        ' If none, put up warning message, otherwise, return
        ' true_instrumentId
        If (Me.PickCameraOdList.SelectedIndex >= 0) Then
            ' List positions match SortedList positions because entries were added in GetByIndex
            ' order, so the key at the same index is the camera id; keys must be UInt32 or
            ' DirectCast throws.
            mSelected = DirectCast(mItems.GetKey(PickCameraOdList.SelectedIndex), UInt32)
            Me.DialogResult = DialogResult.OK
        Else
            Me.Label1.Text = "You must select a camera!"
            ' muck with red...
            If Me.Label1.ForeColor.Equals(Color.Black) Then
                ' Toggling colour on each failed attempt makes repeated clicks visibly flash the
                ' warning.
                Me.Label1.ForeColor = Color.Red
            Else
                Me.Label1.ForeColor = Color.Black
            End If
            ' The OK button's designer DialogResult has already closed-flagged the form before
            ' Click runs, so resetting to None keeps it open.
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub PickCameraDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim first As Integer = 0
        Dim cameras As Integer
        Dim ix As Integer
        For cameras = first To Me.mItems.Count - 1
            Dim item As CameraInfo = DirectCast(mItems.GetByIndex(cameras), CameraInfo)
            Me.PickCameraOdList.Items.Add("Model " + item.Model + " S/N " + item.SerialNumber, Not item.IsRunning)
        Next

        ' ok space out according to number of cameras
        ix = 17 * Me.mItems.Count
        ' Each entry adds 17 pixels; with 3 cameras ix is 51, giving form height 169, list height
        ' 55 and buttons at top 97.
        Me.Height = 118 + ix
        Me.PickCameraOdList.Height() = 4 + ix ' OD list
        Me.PickCameraOK.Top() = 46 + ix
        Me.PickCameraCancel.Top() = 46 + ix
    End Sub

    Private Sub PickCameraOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickCameraOK.Click
        GetSelection()
    End Sub

    Private Sub PickCameraOdList_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PickCameraOdList.DoubleClick
        GetSelection()
    End Sub

End Class
