Option Strict On
Option Explicit On 
Imports System.ComponentModel

Partial Friend Class IntegerTextBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Last accepted value; a failed parse rewrites the text from it.
    ''' </summary>
    Private mValue As Integer
    Private mMinValue As Integer = Integer.MinValue
    Private mMaxValue As Integer = Integer.MaxValue

    ''' <summary>
    ''' Raised only from ParseNumber; setting Value in code changes the text but does not raise
    ''' it.
    ''' </summary>
    Friend Event ValueChanged(ByVal value As Integer)

    <CategoryAttribute("Data"), DefaultValue(0), _
    DescriptionAttribute("The integer value contained in the control.")> _
    Friend Property Value() As Integer
        Get
            Return mValue
        End Get
        Set(ByVal Value As Integer)
            ' Example: range 1 to 100, setting 0 gives Math.Max(0, 1) = 1, then Math.Min(1,
            ' 100) = 1.
            Value = Math.Min(Math.Max(Value, Me.mMinValue), Me.mMaxValue)
            ' The text is rewritten only when the clamped value differs from the stored one.
            If Value <> Me.mValue Then
                Me.mValue = Value
                Me.Text = Me.mValue.ToString
            End If
        End Set
    End Property

    <CategoryAttribute("Data"), DefaultValue(Integer.MinValue), _
    DescriptionAttribute("The minimum value allowed for the Value property.")> _
    Friend Property MinValue() As Integer
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As Integer)
            ' The current value is not re-clamped here; the new limit applies on the next set
            ' or parse.
            mMinValue = Value
        End Set
    End Property

    <CategoryAttribute("Data"), DefaultValue(Integer.MaxValue), _
    DescriptionAttribute("The maximum value allowed for the Value property.")> _
    Friend Property MaxValue() As Integer
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As Integer)
            mMaxValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Commits the typed text, called on Enter and when the box loses focus.
    ''' </summary>
    Private Sub ParseNumber()
        ' Parse the text in the numeric box.
        Dim fOkay As Boolean = True
        Dim fValue As Integer
        Try
            ' Empty text, a lone "-" or a number beyond Integer range such as "99999999999"
            ' throws and is caught.
            fValue = Integer.Parse(Me.Text)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ParseNumber")
            End If
            ' On failure mValue is kept, and the last line restores its text.
            fOkay = False
        End Try
        If fOkay Then
            ' Make sure the number is within range.
            fValue = Math.Min(Math.Max(fValue, mMinValue), mMaxValue)
            ' Example: range 0 to 50, text "075" parses to 75, clamps to 50, fires the event
            ' if 50 was not already held, and shows "50".
            If fValue <> mValue Then
                mValue = fValue
                RaiseEvent ValueChanged(mValue)
            End If
            ' Don't test for no change here because we want the text
            ' reformatted in any case.
            mValue = fValue
        End If
        ' Runs on every path, so leading zeros and out-of-range entries are always rewritten
        ' to the stored value.
        Me.Text = mValue.ToString
    End Sub

    Private Sub IntegerTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim kcKeyCode As Integer = Asc(e.KeyChar)
        ' Only the text before the caret is kept, for the minus check.
        Dim sText As String = Me.Text.Remove(Me.SelectionStart, Me.Text.Length - Me.SelectionStart)
        Select Case kcKeyCode
            ' Keys.D0 is 48, so this covers the codes of "0" through "9"; Keys.Back is 8, the
            ' backspace character.
            Case System.Windows.Forms.Keys.D0 To 57
                ' Allow entry of numeric digits
            Case System.Windows.Forms.Keys.Back
                ' Allow BackSpace
            Case Asc("-")
                ' Allow minus sign if it's not already in the string
                ' because entering a "-" at the beginning of the string
                ' changes its sign
                If InStr(sText, "-") <> 0 Then kcKeyCode = 0
                ' A minus is accepted only at the start of the text and only when MinValue is
                ' negative.
                If Me.SelectionStart <> 0 Then kcKeyCode = 0
                If Me.MinValue >= 0 Then kcKeyCode = 0
            Case Keys.Enter
                ' Enter is kept out of the text and beeps like a rejected key, while
                ' ParseNumber commits the value.
                kcKeyCode = 0
                Call ParseNumber()
            Case Else
                ' Disallow all other control characters and all other special
                ' characters
                kcKeyCode = 0
        End Select
        If kcKeyCode = 0 Then
            ' Rejected keys beep and are marked handled so the TextBox does not insert them.
            Beep()
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub IntegerTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' With all text selected, SelectionStart is 0, so the next key replaces the contents
        ' and a leading minus is allowed.
        Me.SelectAll()
    End Sub

    Private Sub IntegerTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Leaving the box commits the entry, the same as pressing Enter.
        Call ParseNumber()
    End Sub

End Class
