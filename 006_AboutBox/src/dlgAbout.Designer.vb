Partial Public Class dlgAbout

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
	Friend WithEvents lbDescription As System.Windows.Forms.Label
	Friend WithEvents lbVersion As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(dlgAbout))
		Me.PictureBox1 = New System.Windows.Forms.PictureBox
		Me.lbDescription = New System.Windows.Forms.Label
		Me.lbVersion = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'PictureBox1
		'
		Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
		Me.PictureBox1.Location = New System.Drawing.Point(80, 8)
		Me.PictureBox1.Name = "PictureBox1"
		Me.PictureBox1.Size = New System.Drawing.Size(200, 56)
		Me.PictureBox1.TabIndex = 0
		Me.PictureBox1.TabStop = False
		'
		'lbDescription
		'
		Me.lbDescription.Location = New System.Drawing.Point(16, 88)
		Me.lbDescription.Name = "lbDescription"
		Me.lbDescription.Size = New System.Drawing.Size(320, 40)
		Me.lbDescription.TabIndex = 1
		Me.lbDescription.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lbVersion
		'
		Me.lbVersion.Location = New System.Drawing.Point(16, 136)
		Me.lbVersion.Name = "lbVersion"
		Me.lbVersion.Size = New System.Drawing.Size(320, 23)
		Me.lbVersion.TabIndex = 2
		Me.lbVersion.Text = "Version"
		Me.lbVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'dlgAbout
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(354, 167)
		Me.Controls.Add(Me.lbVersion)
		Me.Controls.Add(Me.lbDescription)
		Me.Controls.Add(Me.PictureBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "dlgAbout"
		Me.Text = "dlgAbout"
		Me.ResumeLayout(False)

	End Sub

End Class
