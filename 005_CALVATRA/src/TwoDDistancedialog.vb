Imports System.Threading
Imports oobscsharp.ColorPicker

Public Class TwoDDistanceDialog
#Region "Fields"
    ''' <summary>
    ''' The image window that owns this dialog; Close, Delete and colour selection all call back
    ''' into it, so it must be set through SetParentHandle before any of them run.
    ''' </summary>
    Private mParent As TwoDPicture

    ''' <summary>
    ''' Holds one measured line: its index and its distances and endpoints as already formatted
    ''' text.
    ''' </summary>
    Friend Structure TwoDDistanceDialogData
        Dim nValue As Integer
        Dim strEndpoint1 As String
        Dim strEndpoint2 As String
        Dim strDistanceX As String
        Dim strDistanceY As String
        Dim strTotalDistance As String
    End Structure

    ''' <summary>
    ''' Stored lines keyed by line index; every access here also waits on mDistancesMutex.
    ''' </summary>
    Private mDistances As SortedList = SortedList.Synchronized(New SortedList)
    Private mDistancesMutex As New Mutex

#End Region

#Region "Methods"
    ''' <summary>
    ''' The Object argument is converted to TwoDPicture on assignment, so any other type fails at
    ''' run time.
    ''' </summary>
    Friend Sub SetParentHandle(ByVal frm As Object)
        mParent = frm
    End Sub

    Friend Sub SetCaption(ByVal strCaption As String)
        Me.Text = strCaption
    End Sub

    Friend Sub SetLineColor(ByVal linecolor As Color)
        ColorPictureBox.BackColor = linecolor
    End Sub

    Friend Function GetActiveControlPanel() As ControlPanel
        Return mParent.Boss
    End Function

    ''' <summary>
    ''' Waits up to 200 ms for the mutex. On timeout the line is not stored in mDistances, and that
    ''' is only logged when both flags are set, but the list row is still added.
    ''' </summary>
    Friend Sub AddCouple(ByVal nValue As Integer, ByVal data As TwoDDistanceDialogData)
        If mDistancesMutex.WaitOne(200, False) Then
            mDistances.Add(nValue, data)
            mDistancesMutex.ReleaseMutex()
        Else
            If LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "AddCouple")
            End If
        End If

        ' Lines must arrive in order 0, 1, 2… so the new row lands at index nValue; it is shown
        ' one-based, e.g. nValue 0 gives row "1".
        DistancesListView.Items.Add((nValue + 1).ToString)
        DistancesListView.Items(nValue).SubItems.Add(data.strTotalDistance)
        DistancesListView.Items(nValue).SubItems.Add(data.strEndpoint1)
        DistancesListView.Items(nValue).SubItems.Add(data.strEndpoint2)
        DistancesListView.Items(nValue).SubItems.Add(data.strDistanceX)
        DistancesListView.Items(nValue).SubItems.Add(data.strDistanceY)
        ' New rows start unticked, and unticked rows are the ones Delete keeps.
        DistancesListView.Items(nValue).Checked = False
    End Sub

    ''' <summary>
    ''' The list view is cleared even when the mutex wait times out.
    ''' </summary>
    Friend Sub ClearAll()
        If mDistancesMutex.WaitOne(200, False) Then
            mDistances.Clear()
            mDistancesMutex.ReleaseMutex()
        Else
            If LogErrors And LogMutexWaits Then
                LogGotMutexToErrorLog("mDistancesMutex", True, Me, "ClearAll")
            End If
        End If
        DistancesListView.Items.Clear()
    End Sub

#End Region

#Region "Event Handlers"

    ''' <summary>
    ''' Close raises Closing, which clears and notifies the parent a second time.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.ClearAll()
        mParent.SetDistanceDlgCLosed()
        Me.Close()
    End Sub

#End Region

    ''' <summary>
    ''' Runs on every close, including the title-bar button, so the parent always learns the dialog
    ''' is gone.
    ''' </summary>
    Private Sub TwoDDistanceDialog_Closing(ByVal sender As Object, _
                                           ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.ClearAll()
        mParent.SetDistanceDlgCLosed()
    End Sub

    ''' <summary>
    ''' Routes clicks on child controls to the form's MouseDown handler, so clicking anywhere
    ''' focuses the dialog.
    ''' </summary>
    Private Sub TwoDDistanceDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler ColorPictureBox.MouseDown, AddressOf Me.TwoDDistanceDialog_MouseDown
        AddHandler DistancesListView.MouseDown, AddressOf Me.TwoDDistanceDialog_MouseDown
        AddHandler LabelToRemove.MouseDown, AddressOf Me.TwoDDistanceDialog_MouseDown
        AddHandler LabelAllCoordinate.MouseDown, AddressOf Me.TwoDDistanceDialog_MouseDown
    End Sub

    ''' <summary>
    ''' Maps each kept row's new position to its old row index and leaves the actual removal to the
    ''' parent. With four rows and rows 1 and 3 ticked, sl is {0→0, 1→2}; with every row ticked, sl
    ''' is empty and the dialog closes instead.
    ''' </summary>
    Private Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Dim n As Integer
        Dim k As Integer = 0
        Dim sl As New SortedList
        Me.Focus()
        For n = 0 To DistancesListView.Items.Count - 1
            If DistancesListView.Items(n).Checked = False Then
                sl.Add(k, n)
                k = k + 1
            End If
        Next n

        If sl.Count = 0 Then
            mParent.SetDistanceDlgCLosed()
            Me.Close()
        Else
            If (k > 0) Then
                mParent.SetDistanceDlgRemindList(sl)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The palette opens near the button, and the colour is applied here and sent to the parent
    ''' only when the user confirms with OK.
    ''' </summary>
    Private Sub SelectColorButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectColorButton.Click
        Dim colorpalette As New ColorPaletteDialog(Me.Location.X + SelectColorButton.Location.X + 5, _
                                                   Me.Location.Y + LabelAllCoordinate.Location.Y + 85)
        Me.Focus()
        If colorpalette.ShowDialog = Windows.Forms.DialogResult.OK Then
            ColorPictureBox.BackColor = colorpalette.Color
            mParent.SetDistancesDlgColor(colorpalette.Color)
        End If
        colorpalette.Dispose()
    End Sub

    Private Sub TwoDDistanceDialog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Me.Focus()
    End Sub
End Class
