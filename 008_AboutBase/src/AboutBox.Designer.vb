Partial Class AboutBox
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.Container

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Protected WithEvents btnSysInfo As System.Windows.Forms.Button
    Private WithEvents lblApplicationInfo As System.Windows.Forms.Label
    Private WithEvents lblVersionInfo As System.Windows.Forms.Label
    Private WithEvents lblCopyrightInfo As System.Windows.Forms.Label
    Protected WithEvents lblCustomInfo As System.Windows.Forms.Label
    Private WithEvents PicBar As System.Windows.Forms.PictureBox
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents picLogo As System.Windows.Forms.PictureBox
    Protected WithEvents lblAdditionalInfo As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.lblApplicationInfo = New System.Windows.Forms.Label
        Me.lblVersionInfo = New System.Windows.Forms.Label
        Me.lblCopyrightInfo = New System.Windows.Forms.Label
        Me.PicBar = New System.Windows.Forms.PictureBox
        Me.lblCustomInfo = New System.Windows.Forms.Label
        Me.lblAdditionalInfo = New System.Windows.Forms.Label
        Me.btnSysInfo = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.Location = New System.Drawing.Point(12, 12)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(48, 48)
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        '
        'lblApplicationInfo
        '
        Me.lblApplicationInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblApplicationInfo.Location = New System.Drawing.Point(72, 12)
        Me.lblApplicationInfo.Name = "lblApplicationInfo"
        Me.lblApplicationInfo.Size = New System.Drawing.Size(288, 20)
        Me.lblApplicationInfo.TabIndex = 1
        Me.lblApplicationInfo.Text = "Application Title"
        '
        'lblVersionInfo
        '
        Me.lblVersionInfo.Location = New System.Drawing.Point(72, 36)
        Me.lblVersionInfo.Name = "lblVersionInfo"
        Me.lblVersionInfo.Size = New System.Drawing.Size(288, 16)
        Me.lblVersionInfo.TabIndex = 2
        Me.lblVersionInfo.Text = "Version"
        '
        'lblCopyrightInfo
        '
        Me.lblCopyrightInfo.Location = New System.Drawing.Point(72, 56)
        Me.lblCopyrightInfo.Name = "lblCopyrightInfo"
        Me.lblCopyrightInfo.Size = New System.Drawing.Size(288, 16)
        Me.lblCopyrightInfo.TabIndex = 3
        Me.lblCopyrightInfo.Text = "Copyright"
        '
        'PicBar
        '
        Me.PicBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicBar.Location = New System.Drawing.Point(12, 80)
        Me.PicBar.Name = "PicBar"
        Me.PicBar.Size = New System.Drawing.Size(348, 2)
        Me.PicBar.TabIndex = 4
        Me.PicBar.TabStop = False
        '
        'lblCustomInfo
        '
        Me.lblCustomInfo.Location = New System.Drawing.Point(12, 90)
        Me.lblCustomInfo.Name = "lblCustomInfo"
        Me.lblCustomInfo.Size = New System.Drawing.Size(348, 80)
        Me.lblCustomInfo.TabIndex = 5
        Me.lblCustomInfo.Text = "Custom Info"
        '
        'lblAdditionalInfo
        '
        Me.lblAdditionalInfo.Location = New System.Drawing.Point(12, 174)
        Me.lblAdditionalInfo.Name = "lblAdditionalInfo"
        Me.lblAdditionalInfo.Size = New System.Drawing.Size(348, 64)
        Me.lblAdditionalInfo.TabIndex = 6
        Me.lblAdditionalInfo.Text = "Additional Info"
        '
        'btnSysInfo
        '
        Me.btnSysInfo.Location = New System.Drawing.Point(176, 246)
        Me.btnSysInfo.Name = "btnSysInfo"
        Me.btnSysInfo.Size = New System.Drawing.Size(96, 23)
        Me.btnSysInfo.TabIndex = 8
        Me.btnSysInfo.Text = "&System Info..."
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(284, 246)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 23)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "OK"
        '
        'AboutBox
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(372, 281)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOK, Me.btnSysInfo, Me.lblAdditionalInfo, Me.lblCustomInfo, Me.PicBar, Me.lblCopyrightInfo, Me.lblVersionInfo, Me.lblApplicationInfo, Me.picLogo})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub

End Class
