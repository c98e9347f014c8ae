Partial Public Class AboutBox
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
    Protected WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents PicBar As System.Windows.Forms.PictureBox
    Protected WithEvents lblAdditionalInfo As System.Windows.Forms.Label
    Protected WithEvents lblCustomInfo As System.Windows.Forms.Label
    Private WithEvents lblCopyrightInfo As System.Windows.Forms.Label
    Private WithEvents lblVersionInfo As System.Windows.Forms.Label
    Private WithEvents lblApplicationInfo As System.Windows.Forms.Label
    Private WithEvents picLogo As System.Windows.Forms.PictureBox
    Protected WithEvents btnSysInfo As System.Windows.Forms.Button

    Private components As System.ComponentModel.Container

    '
    ' Clean up any resources being used.
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class
