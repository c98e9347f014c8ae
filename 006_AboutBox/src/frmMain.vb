''' <summary>
''' Main window whose menu handler opens a new dlgAbout, taking its caption and description from the
''' executing assembly's title and description attributes and adding the assembly version to the
''' version label.
''' </summary>
Public Class frmMain
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	<STAThread()> _
	Public Shared Sub Main()
		Application.Run(New frmMain)
	End Sub

	Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
		' Get the original title by reading the Assembly attributes
		Dim ass As System.Reflection.Assembly
		ass = System.Reflection.Assembly.GetExecutingAssembly()
		Dim attrs() As System.Attribute
		attrs = ass.GetCustomAttributes(True)
		Dim attr As System.Attribute

		Dim about As New dlgAbout
		for each attr in attrs
			' Attributes are matched by full type name, and when an attribute is absent the dialog
			' keeps its designer text.
			Select Case attr.GetType.ToString()
				Case "System.Reflection.AssemblyTitleAttribute"
					about.Text = CType(attr, System.Reflection.AssemblyTitleAttribute).Title
				Case "System.Reflection.AssemblyDescriptionAttribute"
					about.lbDescription.Text = CType(attr, System.Reflection.AssemblyDescriptionAttribute).Description
			End Select
		next
		with about.lbVersion
			' The version is appended, so the label's existing text stays as a prefix.
			.Text = .Text & " " & ass.GetName.Version.ToString()
		end with
		' Show is modeless, so each click opens another dialog.
		about.Show()

	End Sub
End Class
