Option Strict On

Partial Public Class PopupHelp

    ''' <summary>
    ''' Shows caller-supplied text in a topmost borderless window that closes when the text is
    ''' clicked, when the label loses focus, or on Escape through the cancel button.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property HelpText() As String
        Get
            Return Me.HelpLabel.Text
        End Get
        Set(ByVal Value As String)
            Me.HelpLabel.Text = Value
        End Set
    End Property

    Private Sub HelpLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLabel.Click
        Me.Close()
    End Sub

    Private Sub HelpLabel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpLabel.Leave
        Me.Close()
    End Sub

    Private Sub EscButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EscButton.Click
        Me.Close()
    End Sub

    Private Sub IsoHelp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' The label must hold focus, or its Leave event would never fire to close the popup.
        Me.HelpLabel.Focus()
    End Sub

    Private Sub IsoHelp_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        Me.Close()
    End Sub

End Class
