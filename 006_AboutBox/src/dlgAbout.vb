''' <summary>
''' Its title and labels are filled in by frmMain before showing.
''' </summary>
Public Class dlgAbout
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

End Class
