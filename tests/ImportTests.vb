Imports System.Data.SqlClient

''' <summary>
''' DBCore.Import, and TestApp's handler that starts it, against the SQL Server stand-in's Northwind
''' (stubs/sqlserver), in a domain with TestApp's configuration, which turns the trace on. Under
''' MONO_IOMAP=all, C:\Import.log is C:/Import.log and G:\x.xml is G:/x.xml.
''' </summary>
Public Class ImportTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so before every test both drive folders exist and
    ''' the log is gone. The folder must exist first, since File.Delete throws for a missing folder
    ''' but not for a missing file. The Contains checks below then see only the current test's
    ''' lines.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory("C:")
        Directory.CreateDirectory("G:")
        File.Delete("C:/Import.log")
    End Sub

    ''' <summary>
    ''' Runs inside the import domain. It reads the full path that ImportInTestApp stored under
    ''' "file" and leaves Start's Boolean result under "imported" for the caller to read back.
    ''' </summary>
    Private Shared Sub StartImport()
        Dim import As New DBCore.Import
        AppDomain.CurrentDomain.SetData("imported", import.Start(CStr(AppDomain.CurrentDomain.GetData("file"))))
    End Sub

    ''' <summary>Imports the file in a domain with the configuration of the program named (TestApp's); True when Start reports success.</summary>
    Private Shared Function ImportInTestApp(ByVal file As String, Optional ByVal program As String = "TestApp.exe") As Boolean
        ' The path is made absolute on this side before it crosses over. DoCallBack returns only
        ' after StartImport has finished, so "imported" is already set when GetData reads it.
        Dim domain As AppDomain = ProgramDomain(program)
        domain.SetData("file", Path.GetFullPath(file))
        domain.DoCallBack(AddressOf StartImport)
        Return CBool(domain.GetData("imported"))
    End Function

    Private Shared Sub NewFileInG()
        ' Calls TestApp's Created handler directly, as a watcher would for G:\new.xml, with no
        ' watcher running and Nothing as the sender.
        TestApp.TestApp.OnCreated(Nothing, New FileSystemEventArgs(WatcherChangeTypes.Created, "G:\", "new.xml"))
    End Sub

    Private Shared Function Employees(ByVal where As String, ByVal value As String) As Integer
        Using cn As New SqlConnection("server=.;database=Northwind;user=sa;pwd="), cmd As New SqlCommand("SELECT COUNT(*) FROM Employees WHERE " & where, cn)
            cmd.Parameters.AddWithValue("@value", value)
            cn.Open()
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>Writes an import file, a DataSet whose rows are Table elements, each of the fields given.</summary>
    Private Shared Sub WriteRows(ByVal file As String, ByVal ParamArray rows As String())
        ' For example, WriteRows(f, "<A>1</A>", "<A>2</A>") writes
        ' <NewDataSet><Table><A>1</A></Table><Table><A>2</A></Table></NewDataSet>. DataSet.ReadXml
        ' reads that as a table named Table with one row per element.
        IO.File.WriteAllText(file, "<NewDataSet>" & String.Concat(rows.Select(Function(r) "<Table>" & r & "</Table>")) & "</NewDataSet>")
    End Sub

    Private Shared Function Unique() As String
        ' "E" followed by the first 12 hex digits of a new GUID, 13 characters in all, so rows
        ' left by earlier runs never match.
        Return "E" & Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    <Fact> Public Sub StartImportsTheEmployeesOfTheFile()
        Dim first As String = Unique(), second As String = Unique()
        WriteRows("employees.xml", "<LastName>" & first & "</LastName><FirstName>Ann</FirstName>", "<LastName>" & second & "</LastName><FirstName>Bob</FirstName>")
        Assert.True(ImportInTestApp("employees.xml"))

        Assert.Equal(1, Employees("LastName = @value", first))
        ' Checking FirstName along with the second name shows that the fields stay paired within
        ' each row.
        Assert.Equal(1, Employees("LastName = @value AND FirstName = 'Bob'", second))
        Dim log As String = File.ReadAllText("C:/Import.log")
        Assert.Contains("Import: Import object created successfully.", log)
        Assert.Contains("T_Import: Import thread has added records successfully.", log)
        Assert.Contains("Start: Thread Import has finished its job.", log)
    End Sub

    <Fact> Public Sub AFileWithAColumnEmployeesLacksLeavesTheTableAndLogsTheError()
        Dim first As String = Unique()
        WriteRows("surnames.xml", "<Surname>Smith</Surname><FirstName>" & first & "</FirstName>")
        Assert.False(ImportInTestApp("surnames.xml"))

        ' No row holds the unique first name, so nothing from the failed file reached the table.
        Assert.Equal(0, Employees("FirstName = @value", first))
        Assert.Contains("T_Import: Missing the DataColumn 'LastName' in the DataTable 'Table' for the SourceColumn 'LastName'.", File.ReadAllText("C:/Import.log"))
    End Sub

    <Fact> Public Sub TestAppImportsAFileCreatedInG()
        Dim last As String = Unique()
        WriteRows("G:/new.xml", "<LastName>" & last & "</LastName><FirstName>Cy</FirstName>")
        ' The handler runs in a fresh domain with TestApp's configuration. The checks right after
        ' it read the log and the table without waiting.
        ProgramDomain("TestApp.exe").DoCallBack(AddressOf NewFileInG)
        Assert.Contains("T_Import: Begin to manage G:\new.xml file.", File.ReadAllText("C:/Import.log"))
        Assert.Equal(1, Employees("LastName = @value", last))
    End Sub

    <Fact> Public Sub TheDatabaseIsTheOneThatTheConfigurationNames()
        ' The copied configuration differs from TestApp's only in its database name, and
        ' ProgramDomain picks it up by program name. A failure to open "Elsewhere" shows that the
        ' connection comes from the configuration file.
        File.WriteAllText("Elsewhere.exe.config", File.ReadAllText("TestApp.exe.config").Replace("database=Northwind", "database=Elsewhere"))
        WriteRows("elsewhere.xml", "<LastName>" & Unique() & "</LastName><FirstName>Di</FirstName>")
        Assert.False(ImportInTestApp("elsewhere.xml", "Elsewhere.exe"))
        Assert.Contains("T_Import: Cannot open database ""Elsewhere""", File.ReadAllText("C:/Import.log"))
    End Sub

    ''' <summary>
    ''' TestApp as its user starts it (README), but with Mono's polling watcher (MONO_MANAGED_WATCHER),
    ''' whose WaitForChanged returns before the handler has run: Main still ends only after the import.
    ''' </summary>
    <Fact> Public Sub TestAppEndsAfterTheImportOfTheFirstFile()
        ' bash makes testapp/C: for the log, a folder literally named G:\, and a relative symlink
        ' testapp/G: that points to it. The backslash and slash forms of G: then reach the same
        ' folder.
        Process.Start("bash", "-c ""rm -rf testapp && mkdir -p testapp/C: 'testapp/G:\' && ln -s 'G:\' testapp/G:""").WaitForExit()
        Dim folder As String = Path.GetFullPath("testapp")
        Dim start As New ProcessStartInfo("mono", Path.GetFullPath("TestApp.exe")) With {.WorkingDirectory = folder, .UseShellExecute = False}
        start.EnvironmentVariables("MONO_MANAGED_WATCHER") = "1"
        Using testApp As Process = Process.Start(start)
            ' The three-second wait gives TestApp time to start watching before the file appears.
            ' WaitForExit(20000) returns False if the process is still running, which fails the
            ' test instead of hanging it.
            Threading.Thread.Sleep(3000)
            ' The file is written into the folder literally named G:\ inside testapp.
            WriteRows(folder & "/G:\first.xml", "<LastName>" & Unique() & "</LastName><FirstName>Ed</FirstName>")
            Assert.True(testApp.WaitForExit(20000))
        End Using
        Assert.Contains("Start: Thread Import has finished its job.", File.ReadAllText(folder & "/C:/Import.log"))
    End Sub
End Class
