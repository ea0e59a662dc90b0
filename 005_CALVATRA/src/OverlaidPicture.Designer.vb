Partial Class OverlaidPicture
	Inherits System.Windows.Forms.PictureBox

#Region " Dispose "
	'/// <summary>
	'/// Clean up any resources being used.
	'/// </summary>
	'/// <param name="disposing"></param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso Not (components Is Nothing) Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
#End Region

#Region " Component Designer generated code "
	'/// <summary>
	'/// The container for the component
	'/// </summary>
	Private components As System.ComponentModel.IContainer
	'/// <summary>
	'/// Required method for Designer support - do not modify
	'/// the contents of this method with the code editor.
	'/// </summary>
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		components = New System.ComponentModel.Container
	End Sub
#End Region

End Class
