Imports System.Reflection

' The windows of the parts share one X display and one message loop a thread: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs an action once, soon, from the thread's message loop: inside a modal dialog or message box,
''' once it is up.
''' </summary>
Friend Class Later
    Private ReadOnly m_action As Action
    Private WithEvents m_timer As New Timer With {.Interval = 50}

    Private Sub New(ByVal action As Action)
        m_action = action
        m_timer.Start()
    End Sub

    Friend Shared Function Run(ByVal action As Action) As Later
        Return New Later(action)
    End Function

    Friend Sub Cancel()
        m_timer.Dispose()
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        Cancel()
        m_action()
    End Sub
End Class

Friend Module UI
    ''' <summary>Runs an action that may show a message box; closes the box and returns its text, or "".</summary>
    Friend Function MessageFrom(ByVal action As Action) As String
        Dim text As String = ""
        Dim closer As Later = Later.Run(
            Sub()
                Dim box As Form = Application.OpenForms.Cast(Of Form).Last()
                text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                box.Close()
            End Sub)
        action()
        closer.Cancel()
        Return text
    End Function

    ''' <summary>
    ''' Starts a program's own Main in an AppDomain of its own, so that Assembly.GetEntryAssembly is
    ''' that program, as when a user starts it. Once its window is up, script runs there, leaves
    ''' what it saw in the domain's data, and every window is closed, which ends Main.
    ''' </summary>
    Friend Function RunProgram(ByVal exeName As String, ByVal script As CrossAppDomainDelegate) As AppDomain
        Dim domain As AppDomain = ProgramDomain(exeName)
        domain.SetData("script", script)
        domain.DoCallBack(AddressOf StartScriptLater)
        domain.ExecuteAssembly(Path.Combine(domain.BaseDirectory, exeName))
        Assert.Null(domain.GetData("error"))
        Return domain
    End Function

    ''' <summary>An AppDomain with a program's folder and configuration file, as when it runs.</summary>
    Friend Function ProgramDomain(ByVal exeName As String) As AppDomain
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = exeName & ".config"}
        Return AppDomain.CreateDomain(exeName, Nothing, setup)
    End Function

    Private Sub StartScriptLater()
        Later.Run(
            Sub()
                Try
                    CType(AppDomain.CurrentDomain.GetData("script"), CrossAppDomainDelegate)()
                Catch ex As Exception
                    AppDomain.CurrentDomain.SetData("error", ex.ToString())
                End Try
                For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    open.Close()
                Next
            End Sub)
    End Sub
End Module
