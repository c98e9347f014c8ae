Imports DBCore

Module TestApp

    ' Set once the handler's import has ended: the handler runs on a background thread, which
    ' would die with the process if Main returned first.
    Private m_imported As New Threading.ManualResetEvent(False)

    Sub Main()
        Dim test = New System.IO.FileSystemWatcher("G:\")
        AddHandler test.Created, AddressOf OnCreated
        test.EnableRaisingEvents = True
        test.Filter = "*.xml"
        test.IncludeSubdirectories = True
        ' Blocks until one matching file is created and imported, then Main returns and the tool exits.
        test.WaitForChanged(IO.WatcherChangeTypes.Created)
        m_imported.WaitOne()
    End Sub

    Sub OnCreated(ByVal o As Object, ByVal e As IO.FileSystemEventArgs)
        Dim count = New DBCore.Import
        count.Start(e.FullPath)
        m_imported.Set()
    End Sub


End Module
