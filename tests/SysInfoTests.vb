Imports Microsoft.Win32
Imports WinFormsUtilityTemplate

''' <summary>
''' The About box's System Info, in WinFormsUtilityTemplate as its user starts it, with the registry
''' value that stubs/sysinfo writes (as root) pointed at the System Information stand-in or elsewhere.
''' </summary>
Public Class SysInfoTests
    Private Const ksKey As String = "SOFTWARE\Microsoft\Shared Tools\MSINFO"

    Private Shared Sub ShowSysInfo()
        Dim about As New AboutForm
        AppDomain.CurrentDomain.SetData("message", MessageFrom(AddressOf about.ShowSysInfo))
    End Sub

    ''' <summary>The message ShowSysInfo gave with the PATH value set to target.</summary>
    Private Function MessageWithPath(ByVal target As String) As String
        Dim key As RegistryKey = Registry.LocalMachine.CreateSubKey(ksKey)
        Dim was As Object = key.GetValue("PATH")
        key.SetValue("PATH", target)
        key.Flush()
        Try
            Return CStr(RunProgram("WinFormsUtilityTemplate.exe", AddressOf ShowSysInfo).GetData("message"))
        Finally
            If was Is Nothing Then key.DeleteValue("PATH") Else key.SetValue("PATH", was)
            key.Close()
        End Try
    End Function

    <Fact> Public Sub SystemInfoStartsTheProgramThatTheRegistryNames()
        Dim standIn As String = Path.GetFullPath("SysInfo.exe")
        Assert.Equal("", MessageWithPath(standIn))

        Dim started As Process = Nothing
        For tries As Integer = 1 To 50
            started = Process.GetProcesses().FirstOrDefault(
                Function(p) File.Exists("/proc/" & p.Id & "/cmdline") AndAlso File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(standIn))
            If started IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(started)
        started.Kill()
    End Sub

    <Fact> Public Sub SystemInfoSaysSoWhenTheFileIsMissing()
        Assert.Equal("System Information is unavailable at this time (MSInfo path not found).", MessageWithPath("/nowhere/MSINFO32.EXE"))
    End Sub
End Class
