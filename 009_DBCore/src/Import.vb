Imports System.Data.SqlClient
Imports System.Threading

Public Class Import

    Private m_dbConn As SqlConnection
    Private m_ds As DataSet
    Private m_da As SqlDataAdapter
    Private m_bImported As Boolean

    Private m_ts As New TraceSwitch("ImportTS", "DBCore.Import class switch")

    Public Sub New()
        Try
            Dim l_cb As SqlCommandBuilder
            Dim l_objTw As New TextWriterTraceListener("C:\Import.log")

            ' The default listener should be removed in a real application.
            Trace.Listeners(0).Close()
            Trace.Listeners.RemoveAt(0)
            Trace.Listeners.Add(l_objTw)

            ' The connection string is the setting "Northwind" of the program's configuration file.
            m_dbConn = New SqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("Northwind").ConnectionString)

            m_da = New SqlDataAdapter("SELECT LastName, FirstName FROM Employees", m_dbConn)
            ' The builder supplies the INSERT, UPDATE and DELETE commands that Update needs.
            ' It stays attached to the adapter without being kept in a field.
            l_cb = New SqlCommandBuilder(m_da)

            m_ds = New DataSet

            Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - Import: Import object created successfully.")
        Catch ex As Exception
            ' Failures are only logged. Any field not yet set stays Nothing, and T_Import
            ' later logs the resulting error.
            Trace.WriteLineIf(m_ts.TraceError, Date.Now() & " - Import: " & ex.Message)
        Finally
            Trace.Flush()
        End Try

    End Sub ' New

    ''' <summary>Imports the file on a worker thread and waits for it: False when the import failed (the log tells why).</summary>
    Public Function Start(ByVal strFullPath As String) As Boolean
        ' ThreadStart takes no argument, so the file path travels to the worker in the
        ' thread's Name.
        Dim l_mthImpt As Thread = New Thread(AddressOf T_Import)

        ' The strFullPath is set to the Name property of Thread Import.
        l_mthImpt.Name = strFullPath
        l_mthImpt.Start()

        Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - Start: Thread Import is started.")

        Do While l_mthImpt.IsAlive
            ' Sleep the main thread: the system will wait the worked thread until finished.
            Thread.Sleep(1000)
            Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - Start: Thread Import has slept 1 second.")
        Loop

        Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - Start: Thread Import has finished its job.")

        ' This runs only after the worker has ended, so its last messages reach the log.
        Trace.Close()
        Return m_bImported
    End Function

    Private Sub T_Import()
        Try
            Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - T_Import: Begin to manage " & Thread.CurrentThread.Name & " file.")

            m_ds.ReadXml(Thread.CurrentThread.Name)
            ' Rows loaded by ReadXml are marked as added, so Update sends them as INSERTs.
            m_da.Update(m_ds)
            m_bImported = True

            Trace.WriteLineIf(m_ts.TraceInfo, Date.Now() & " - T_Import: Import thread has added records successfully.")

        Catch ex As Exception
            Trace.WriteLineIf(m_ts.TraceError, Date.Now() & " - T_Import: " & ex.Message)
        Finally
            Trace.Flush()
        End Try
    End Sub

End Class
