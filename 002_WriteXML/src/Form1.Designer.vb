Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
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
    Friend WithEvents btnClearGrid As System.Windows.Forms.Button
    Friend WithEvents btnReadADORS As System.Windows.Forms.Button
    Friend WithEvents btnReadRS As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtXMLReadPath As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnReadDS As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents btnWriteDS As System.Windows.Forms.Button
    Friend WithEvents btnWriteRS As System.Windows.Forms.Button
    Friend WithEvents txtXMLDSWritePath As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtXMLRSWritePath As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtXMLReadPath = New System.Windows.Forms.TextBox
        Me.btnWriteDS = New System.Windows.Forms.Button
        Me.txtXMLDSWritePath = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnReadADORS = New System.Windows.Forms.Button
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.btnWriteRS = New System.Windows.Forms.Button
        Me.txtXMLRSWritePath = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnReadDS = New System.Windows.Forms.Button
        Me.btnReadRS = New System.Windows.Forms.Button
        Me.btnClearGrid = New System.Windows.Forms.Button
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ADO RS XML Path:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtXMLReadPath
        '
        Me.txtXMLReadPath.Location = New System.Drawing.Point(172, 12)
        Me.txtXMLReadPath.Name = "txtXMLReadPath"
        Me.txtXMLReadPath.Size = New System.Drawing.Size(220, 20)
        Me.txtXMLReadPath.TabIndex = 0
        Me.txtXMLReadPath.Text = "txtXMLReadPath"
        '
        'btnWriteDS
        '
        Me.btnWriteDS.Location = New System.Drawing.Point(408, 40)
        Me.btnWriteDS.Name = "btnWriteDS"
        Me.btnWriteDS.Size = New System.Drawing.Size(90, 23)
        Me.btnWriteDS.TabIndex = 4
        Me.btnWriteDS.Text = "Write .NET DS"
        '
        'txtXMLDSWritePath
        '
        Me.txtXMLDSWritePath.Location = New System.Drawing.Point(172, 40)
        Me.txtXMLDSWritePath.Name = "txtXMLDSWritePath"
        Me.txtXMLDSWritePath.Size = New System.Drawing.Size(220, 20)
        Me.txtXMLDSWritePath.TabIndex = 3
        Me.txtXMLDSWritePath.Text = "txtXMLDSWritePath"
        '
        'Label2
        '
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "ADO.NET DS XML Path:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnReadADORS
        '
        Me.btnReadADORS.Location = New System.Drawing.Point(512, 12)
        Me.btnReadADORS.Name = "btnReadADORS"
        Me.btnReadADORS.Size = New System.Drawing.Size(90, 23)
        Me.btnReadADORS.TabIndex = 2
        Me.btnReadADORS.Text = "Read ADO RS"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(8, 96)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(596, 148)
        Me.DataGrid1.TabIndex = 9
        '
        'btnWriteRS
        '
        Me.btnWriteRS.Location = New System.Drawing.Point(408, 68)
        Me.btnWriteRS.Name = "btnWriteRS"
        Me.btnWriteRS.Size = New System.Drawing.Size(90, 23)
        Me.btnWriteRS.TabIndex = 7
        Me.btnWriteRS.Text = "Write .NET RS"
        '
        'txtXMLRSWritePath
        '
        Me.txtXMLRSWritePath.Location = New System.Drawing.Point(172, 68)
        Me.txtXMLRSWritePath.Name = "txtXMLRSWritePath"
        Me.txtXMLRSWritePath.Size = New System.Drawing.Size(220, 20)
        Me.txtXMLRSWritePath.TabIndex = 6
        Me.txtXMLRSWritePath.Text = "txtXMLRSWritePath"
        '
        'Label3
        '
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 12)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Converted ADO.NET DS Path:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnReadDS
        '
        Me.btnReadDS.Location = New System.Drawing.Point(512, 40)
        Me.btnReadDS.Name = "btnReadDS"
        Me.btnReadDS.Size = New System.Drawing.Size(90, 23)
        Me.btnReadDS.TabIndex = 5
        Me.btnReadDS.Text = "Read .NET DS"
        '
        'btnReadRS
        '
        Me.btnReadRS.Location = New System.Drawing.Point(512, 68)
        Me.btnReadRS.Name = "btnReadRS"
        Me.btnReadRS.Size = New System.Drawing.Size(90, 23)
        Me.btnReadRS.TabIndex = 8
        Me.btnReadRS.Text = "Read .NET RS"
        '
        'btnClearGrid
        '
        Me.btnClearGrid.Location = New System.Drawing.Point(408, 12)
        Me.btnClearGrid.Name = "btnClearGrid"
        Me.btnClearGrid.Size = New System.Drawing.Size(90, 23)
        Me.btnClearGrid.TabIndex = 1
        Me.btnClearGrid.Text = "Clear Grid"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(612, 246)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnClearGrid, Me.btnReadRS, Me.btnReadDS, Me.txtXMLRSWritePath, Me.Label3, Me.btnWriteRS, Me.DataGrid1, Me.btnReadADORS, Me.txtXMLDSWritePath, Me.Label2, Me.btnWriteDS, Me.txtXMLReadPath, Me.Label1})
        Me.Name = "Form1"
        Me.Text = "Form1"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
