' Stand-in for Windows' System Information (MSInfo32), which the About boxes start through the
' registry value HKLM\SOFTWARE\Microsoft\Shared Tools\MSINFO, PATH. Started plainly, it shows this
' machine's operating system, processor, memory and runtime in a window. Started with /register (as
' root), it writes its own path into that value of Mono's registry and ends.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32

Module SysInfo
    Sub Main(ByVal args() As String)
        If args.Length > 0 AndAlso args(0) = "/register" Then
            Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Shared Tools\MSINFO").SetValue("PATH", GetType(SysInfo).Assembly.Location)
            Return
        End If

        Dim report As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .Text = String.Join(vbCrLf, Details())}
        Dim window As New Form With {.Text = "System Information", .Width = 520, .Height = 220}
        window.Controls.Add(report)
        Application.Run(window)
    End Sub

    Private Function Details() As String()
        Dim mono As Type = Type.GetType("Mono.Runtime")
        Dim runtime As String = "CLR " & Environment.Version.ToString()
        If mono IsNot Nothing Then runtime = "Mono " & CStr(mono.GetMethod("GetDisplayName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, Nothing))
        Return New String() {
            "OS Name: " & Environment.OSVersion.ToString(),
            "System Name: " & Environment.MachineName,
            "Processor: " & ProcLine("/proc/cpuinfo", "model name") & " (" & Environment.ProcessorCount & " processors)",
            "Total Physical Memory: " & ProcLine("/proc/meminfo", "MemTotal"),
            "Runtime: " & runtime}
    End Function

    ' The value of the first "name: value" line of a /proc file, or "unknown".
    Private Function ProcLine(ByVal file As String, ByVal name As String) As String
        If Not IO.File.Exists(file) Then Return "unknown"
        For Each line As String In IO.File.ReadLines(file)
            If line.StartsWith(name) Then Return line.Substring(line.IndexOf(":"c) + 1).Trim()
        Next
        Return "unknown"
    End Function
End Module
