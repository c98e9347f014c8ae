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

    Friend Shared Sub Run(ByVal action As Action)
        Dim once As New Later(action)
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs) Handles m_timer.Tick
        m_timer.Dispose()
        m_action()
    End Sub
End Class

Friend Module UI
    ''' <summary>Closes the message box that is up and returns its text.</summary>
    Friend Function CloseMessageBox() As String
        Dim box As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        Dim text As Object = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
        box.Close()
        Return CStr(text)
    End Function

    ''' <summary>Clicks a button that shows a message box, and returns the box's text ("" when none came up).</summary>
    Friend Function ClickForMessage(ByVal button As Button) As String
        Dim text As String = ""
        Later.Run(Sub() text = CloseMessageBox())
        button.PerformClick()
        Return text
    End Function

    ''' <summary>
    ''' Starts a program's own Main in an AppDomain of its own, so that Assembly.GetEntryAssembly is
    ''' that program, as when a user starts it. Once its window is up, script runs there, leaves
    ''' what it saw in the domain's data, and every window is closed, which ends Main.
    ''' </summary>
    Friend Function RunProgram(ByVal exeName As String, ByVal script As CrossAppDomainDelegate) As AppDomain
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory}
        Dim domain As AppDomain = AppDomain.CreateDomain(exeName, Nothing, setup)
        domain.SetData("script", script)
        domain.DoCallBack(AddressOf StartScriptLater)
        domain.ExecuteAssembly(Path.Combine(setup.ApplicationBase, exeName))
        Assert.Null(domain.GetData("error"))
        Return domain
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
