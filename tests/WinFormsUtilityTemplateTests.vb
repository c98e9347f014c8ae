Imports WinFormsUtilityTemplate

''' <summary>
''' MainForm runs from the program's own Main (see RunProgram), so its settings file is the one
''' beside WinFormsUtilityTemplate.exe, as for a user.
''' </summary>
Public Class WinFormsUtilityTemplateTests
    Private Const ksExe As String = "WinFormsUtilityTemplate.exe"

    ''' <summary>
    ''' xUnit builds the class anew for each test, so every program run starts without the settings
    ''' file beside the exe, and defaults apply.
    ''' </summary>
    Public Sub New()
        If File.Exists(ksExe & ".xml") Then File.Delete(ksExe & ".xml")
    End Sub

    Private Shared Function Main() As MainForm
        ' Takes the first open form as MainForm; CType throws if any other form is first.
        Return CType(Application.OpenForms(0), MainForm)
    End Function

    Private Shared Sub Keep(ByVal key As String, ByVal value As Object)
        ' The scripts run in the program's domain, so values go into its data for the test to read
        ' back through GetData.
        AppDomain.CurrentDomain.SetData(key, value)
    End Sub

    Private Shared Sub ApplyThenLoad()
        Dim form As MainForm = Main()
        form.txtTitleBar.Text = "Saved title"
        form.chkShowInstructions.Checked = False
        ' Apply saves the title and check box and sets the window title. The controls are then
        ' changed so that Load has something to put back.
        form.btnApply.PerformClick()
        Keep("applied title", form.Text)
        form.txtTitleBar.Text = "Changed"
        form.chkShowInstructions.Checked = True
        form.btnLoad.PerformClick()
        Keep("title", form.txtTitleBar.Text & "|" & form.Text)
        Keep("checked", form.chkShowInstructions.Checked)
        Keep("instructions", form.lblInstructions.Visible)
    End Sub

    <Fact> Public Sub ApplySettingsThenLoadSettingsBringsTheTitleAndCheckBoxBack()
        Dim run As AppDomain = RunProgram(ksExe, AddressOf ApplyThenLoad)
        Assert.Equal("Saved title", run.GetData("applied title"))
        Assert.Equal("Saved title|Saved title", run.GetData("title"))
        Assert.Equal(False, run.GetData("checked"))
        Assert.Equal(False, run.GetData("instructions"))
    End Sub

    Private Shared Sub ToggleInstructions()
        Dim form As MainForm = Main()
        ' And on two Booleans is a logical And here: True only when the box is checked and the
        ' label is shown at start.
        Keep("at start", form.chkShowInstructions.Checked And form.lblInstructions.Visible)
        form.chkShowInstructions.Checked = False
        Keep("unchecked", form.lblInstructions.Visible)
        form.chkShowInstructions.Checked = True
        Keep("checked", form.lblInstructions.Visible)
        Keep("version menu", form.mnuVersion.Text)
    End Sub

    <Fact> Public Sub TheCheckBoxShowsAndHidesTheInstructions()
        Dim run As AppDomain = RunProgram(ksExe, AddressOf ToggleInstructions)
        Assert.Equal(True, run.GetData("at start"))
        Assert.Equal(False, run.GetData("unchecked"))
        Assert.Equal(True, run.GetData("checked"))
        Assert.Equal("v1.0.1.2", run.GetData("version menu"))
    End Sub

    Private Shared Sub MoveAndClose()
        ' Nothing is saved here; RunProgram closes the window after the script, and the test
        ' expects that closing stores the bounds and title.
        Main().Bounds = New Drawing.Rectangle(130, 120, 500, 400)
        Main().txtTitleBar.Text = "Kept on closing"
    End Sub

    Private Shared Sub ReadBounds()
        Keep("bounds", Main().Bounds)
        Keep("title", Main().Text)
    End Sub

    <Fact> Public Sub ClosingSavesTheWindowAndTheNextStartAppliesIt()
        RunProgram(ksExe, AddressOf MoveAndClose)
        ' The second run starts fresh and sees only what the first run left in the settings file.
        Dim run As AppDomain = RunProgram(ksExe, AddressOf ReadBounds)
        Dim bounds As Drawing.Rectangle = CType(run.GetData("bounds"), Drawing.Rectangle)
        Assert.Equal(New Drawing.Size(500, 400), bounds.Size)
        ' Only the size and left edge are compared; the top is not checked.
        Assert.Equal(130, bounds.Left)
        Assert.Equal("Kept on closing", run.GetData("title"))
    End Sub

    Private Shared Sub ReadAbout()
        ' The About box holds PerformClick below until it closes. Later runs the reads from its
        ' message loop once it is up, then closes it so the click returns.
        Later.Run(
            Sub()
                Dim about As AboutForm = Application.OpenForms.OfType(Of AboutForm).Single()
                Keep("title", about.TitleBarText)
                Keep("version", about.VersionInfo)
                Keep("custom", about.CustomInfo)
                Keep("additional", about.AdditionalInfo)
                about.Close()
            End Sub)
        Main().mnuHelpAbout.PerformClick()
    End Sub

    <Fact> Public Sub HelpAboutShowsTheProgramsAssemblyAndTheVersionsLine()
        Dim run As AppDomain = RunProgram(ksExe, AddressOf ReadAbout)
        Dim program As Reflection.AssemblyName = Reflection.AssemblyName.GetAssemblyName(ksExe)
        Assert.Equal("About " & program.Name, run.GetData("title"))
        Assert.Equal("Version " & program.Version.ToString(), run.GetData("version"))
        ' The base directory without its trailing slash is expected in the About box's location
        ' line.
        Assert.Contains("Assembly Location: " & AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c), CStr(run.GetData("custom")))
        Assert.EndsWith("About=v1.0.3.4. AssemblyInfo=v1.0.0.5. Settings=v1.0.2.0.", CStr(run.GetData("additional")))
    End Sub
End Class
