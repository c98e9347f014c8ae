' Example of the two libraries that no program of the project uses yet: AssemblyReader prints this
' program's details, then 006's AboutBox dialog shows them until OK is clicked.
Module Example
    Sub Main()
        Dim info As New AssemblyReader.AssemblyReader
        Console.WriteLine("{0} {1}: {2}, {3}", info.Name, info.Version, info.Title, info.Company)

        Dim about As New AboutBox.AboutBox
        about.ShowDialog()
    End Sub
End Module
