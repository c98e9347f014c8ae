Imports DBCore

Module TestApp

    ' Set once the handler's import has ended: the handler runs on a background thread, which
    ' would die with the process if Main returned first.
    Private m_imported As New Threading.ManualResetEvent(False)

    Sub Main()
        Dim watcher = New System.IO.FileSystemWatcher("G:\")
        AddHandler watcher.Created, AddressOf OnCreated
        watcher.EnableRaisingEvents = True
        watcher.Filter = "*.xml"
        watcher.IncludeSubdirectories = True
        ' Blocks until one matching file is created and imported, then Main returns and the tool exits.
        watcher.WaitForChanged(IO.WatcherChangeTypes.Created)
        m_imported.WaitOne()
    End Sub

    Sub OnCreated(ByVal o As Object, ByVal e As IO.FileSystemEventArgs)
        Dim import = New DBCore.Import
        import.Start(e.FullPath)
        m_imported.Set()
    End Sub


End Module
