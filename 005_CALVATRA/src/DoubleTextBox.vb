Option Strict On
Option Explicit On 
Imports System.ComponentModel
Imports System.Globalization

Partial Friend Class DoubleTextBox

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Dim ci As CultureInfo = CultureInfo.CurrentCulture
        ' The separator comes from the culture in effect when the control is built, so it
        ' matches what Double.Parse in ParseNumber expects under that same culture.
        mstrDecimalSeparator = ci.NumberFormat.NumberDecimalSeparator
        ' Asc keeps only the code of the separator's first character, and the KeyPress Select
        ' Case compares each typed character against that code.
        mnDecimalSeparator = Asc(mstrDecimalSeparator)

    End Sub

    ''' <summary>
    ''' Holds the last accepted value; when parsing fails, the text is rewritten from it.
    ''' </summary>
    Private mValue As Double
    Private mMinValue As Double = Double.MinValue
    Private mMaxValue As Double = Double.MaxValue
    Private mFormatString As String = ""
    ''' <summary>
    ''' Raised only from ParseNumber after typed input changes the value; setting Value in code
    ''' updates the text without raising it.
    ''' </summary>
    Friend Event ValueChanged(ByVal value As Double)

    Private mnDecimalSeparator As Integer
    Private mstrDecimalSeparator As String

    <CategoryAttribute("Data"), DefaultValue(0), _
    DescriptionAttribute("The floating point value contained in the control.")> _
    Friend Property Value() As Double
        Get
            Return Me.mValue
        End Get
        Set(ByVal Value As Double)
            ' Clamps before comparing, so with range 0 to 10, setting 12 stores 10; if 10 was
            ' already held, the text is left untouched.
            If Value < Me.mMinValue Then Value = Me.mMinValue
            If Value > Me.mMaxValue Then Value = Me.mMaxValue
            If Value <> Me.mValue Then
                Me.mValue = Value
                Me.Text = CStr(Me.Value.ToString(Me.mFormatString))
            End If
        End Set
    End Property

    <CategoryAttribute("Data"), DefaultValue(Double.MinValue), _
    DescriptionAttribute("The minimum value allowed for the Value property.")> _
    Friend Property MinValue() As Double
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As Double)
            ' The current value is not re-clamped here; the new limit takes effect on the next
            ' Value set or parse.
            mMinValue = Value
        End Set
    End Property

    <CategoryAttribute("Data"), DefaultValue(Double.MaxValue), _
    DescriptionAttribute("The maximum value allowed for the Value property.")> _
    Friend Property MaxValue() As Double
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As Double)
            mMaxValue = Value
        End Set
    End Property

    <CategoryAttribute("Data"), DefaultValue(""), _
    DescriptionAttribute("The numeric format specifier to format the output.")> _
    Friend Property FormatString() As String
        Get
            Return Me.mFormatString
        End Get
        Set(ByVal Value As String)
            Me.mFormatString = Value
        End Set
    End Property

    ''' <summary>
    ''' Commits the typed text, called on Enter and when the box loses focus.
    ''' </summary>
    Private Sub ParseNumber()
        Dim fOkay As Boolean = True
        Dim fValue As Double
        Try
            ' Parses with the current culture, so empty text or a lone "-" throws and is
            ' caught below.
            fValue = Double.Parse(Me.Text)
        Catch ex As Exception
            If LogErrors And LogExceptions Then
                LogExceptionToErrorLog(ex, Me, "ParseNumber")
            End If
            ' A failed parse keeps mValue, and the last line puts its text back.
            fOkay = False
        End Try
        If fOkay Then
            If fValue < Me.mMinValue Then fValue = Me.mMinValue
            If fValue > Me.mMaxValue Then fValue = Me.mMaxValue
            ' Example: range 0 to 10, text "12.5" clamps to 10, the event fires if 10 was not
            ' already held, and the text becomes "10" with an empty FormatString.
            If fValue <> mValue Then
                mValue = fValue
                RaiseEvent ValueChanged(mValue)
            End If
        End If
        ' Runs on every path, so valid input is reformatted too, e.g. "3.14159" shows as
        ' "3.14" when FormatString is "F2".
        Me.Text = mValue.ToString(mFormatString)
    End Sub
    Private Sub DoubleTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim kcKeyCode As Integer = Asc(e.KeyChar)
        ' sText holds the characters outside the selection that the key replaces, and the minus
        ' and separator checks look at that part.
        Dim sText As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength)
        Select Case kcKeyCode
            ' Keys.D0 is 48, so this range covers the character codes of "0" through "9".
            Case System.Windows.Forms.Keys.D0 To 57
                ' Allow entry of numeric digits
            Case System.Windows.Forms.Keys.Back
                ' Allow BackSpace
            Case Asc("-")
                ' Allow minus sign if it's not already in the string
                ' because entering a "-" at the beginning of the string
                ' changes its sign
                If InStr(sText, "-") <> 0 Then kcKeyCode = 0
                ' Together these accept a minus only at the start of the text and only when
                ' MinValue is negative.
                If Me.SelectionStart <> 0 Then kcKeyCode = 0
                If Me.MinValue >= 0 Then kcKeyCode = 0
            Case Me.mnDecimalSeparator
                ' Allow decimal point if it's not already in the string
                If InStr(sText, Me.mstrDecimalSeparator) <> 0 Then kcKeyCode = 0
            Case Keys.Enter
                ' Zeroing the code keeps the Enter character out of the text through the
                ' rejection path below, while ParseNumber commits the value.
                kcKeyCode = 0
                Call ParseNumber()
            Case Else
                ' Disallow all other control characters and all other special
                ' characters
                kcKeyCode = 0
        End Select
        If kcKeyCode = 0 Then
            ' Every rejected key beeps and is marked handled so the TextBox does not insert
            ' it.
            Beep()
            e.Handled = True
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub DoubleTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' With everything selected, SelectionStart is 0 and nothing lies before it, so the
        ' next key replaces the text and a leading minus or separator is accepted.
        Me.SelectAll()
    End Sub

    Private Sub DoubleTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Leaving the box commits whatever was typed, the same as pressing Enter.
        Call ParseNumber()
    End Sub

End Class
