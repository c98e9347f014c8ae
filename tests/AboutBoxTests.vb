Imports AboutBox

Public Class AboutBoxTests
    <Fact> Public Sub HelpAboutOpensDlgAboutWithTheAssemblysTitleAndVersion()
        Dim main As New frmMain
        main.MenuItem9.PerformClick()
        ' Single fails unless exactly one dlgAbout is open after the click, and the version
        ' expected is the one of the assembly that defines frmMain.
        Dim about As dlgAbout = Application.OpenForms.OfType(Of dlgAbout).Single()
        Dim program As Reflection.Assembly = GetType(frmMain).Assembly
        Assert.Equal("AboutBox", about.Text)
        Assert.Equal("Version " & program.GetName().Version.ToString(), about.lbVersion.Text)
        ' The picture box must hold an image, not just exist on the form.
        Assert.NotNull(about.PictureBox1.Image)
        about.Close()
        main.Close()
    End Sub
End Class
