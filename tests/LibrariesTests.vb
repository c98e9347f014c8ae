''' <summary>
''' AssemblyReader (010) and 006's AboutBox dialog, in examples/Libraries as it runs: the dialog is up
''' when the script reads it.
''' </summary>
Public Class LibrariesTests
    Private Shared Sub ReadDialogAndReader()
        Dim about As AboutBox.AboutBox = Application.OpenForms.OfType(Of AboutBox.AboutBox).Single()
        AppDomain.CurrentDomain.SetData("dialog", String.Join("|", about.TitleBarText, about.ApplicationInfo, about.VersionInfo, about.CustomInfo))
        Dim reader As New AssemblyReader.AssemblyReader
        AppDomain.CurrentDomain.SetData("reader", String.Join("|", reader.Name, reader.Version, reader.Title, reader.Company, reader.Product))
    End Sub

    <Fact> Public Sub TheExampleShowsItsOwnDetails()
        Dim run As AppDomain = RunProgram("Libraries.exe", AddressOf ReadDialogAndReader)
        Assert.Equal("About Libraries|Library example|Version 1.0.0.0|This application was developed by Example Company.", run.GetData("dialog"))
        Assert.Equal("Libraries|1.0.0.0|Library example|Example Company|Libraries", run.GetData("reader"))
    End Sub
End Class
