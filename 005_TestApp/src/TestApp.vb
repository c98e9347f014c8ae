Imports DBCore

Module TestApp

    Sub Main()
        Dim test = New System.IO.FileSystemWatcher("G:\")
        AddHandler test.Created, AddressOf OnCreated
        test.EnableRaisingEvents = True
        test.Filter = "*.xml"
        test.IncludeSubdirectories = True
        ' Blocks until one matching file is created, then Main returns and the tool exits.
        test.WaitForChanged(IO.WatcherChangeTypes.Created)
    End Sub

    Sub OnCreated(ByVal o As Object, ByVal e As IO.FileSystemEventArgs)
        Dim count = New DBCore.Import
        count.Start(e.FullPath)
    End Sub


End Module
