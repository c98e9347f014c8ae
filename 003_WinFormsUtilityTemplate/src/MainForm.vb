' Runs a small WinForms utility whose main window keeps its own bounds and two user options
' between runs through Settings.AppSettings. Load appends the version to a menu item, then
' restores the form bounds, followed by the title and instructions options. Closing writes both
' groups back. Each load or save routine builds its own AppSettings with the same storage flag and
' uses the section and key constants below. Those key strings must stay identical between reads
' and writes, or stored values are silently replaced by defaults.
Option Explicit On 
Option Strict On

Imports System.ComponentModel

Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WinForms controls and common dialogs need a single-threaded apartment, so the entry point
    ''' carries STAThread before starting the message loop.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm())
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public AppVersion As String = "1.0.1.2"
    Public CodeVersion As String = "1.0.0.1"

    ''' <summary>
    ''' Filled from AppSettings.CodeVersion in LoadFormSettings and used only in the About text, so
    ''' it stays Nothing until the form has loaded.
    ''' </summary>
    Private settingsVersion As String
    ''' <summary>
    ''' Passed to every AppSettings constructor here, so changing it switches the choice for all
    ''' four load and save routines together.
    ''' </summary>
    Private kbAlwaysUseIsoStorage As Boolean = False

    ' Form Settings keys
    Private Const ksFormSettings As String = "FormSettings"
    Private Const ksFormLeft As String = "FormLeft"
    Private Const ksFormTop As String = "FormTop"
    Private Const ksFormWidth As String = "FormWidth"
    Private Const ksFormHeight As String = "FormHeight"
    Private Const ksFormWindowState As String = "WindowState"

    ' app's settings keys
    Private Const ksAppSettings As String = "AppSettings"
    Private Const ksAppTitleBarText As String = "TitleBarText"
    Private Const ksAppShowInstructions As String = "ShowInstructions"

    ' application settings default values
    Private Const ksAppTitleDefault As String = "Utility Template"
    ''' <summary>
    ''' Used when no stored value exists, so a first run shows the instructions label.
    ''' </summary>
    Private Const kbAppSIDefault As Boolean = True

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

#Region " App Startup & Shutdown handlers "

    ''' <summary>
    ''' Saves while the form still exists so control values and bounds can be read; each routine
    ''' writes the settings file itself.
    ''' </summary>
    Private Sub MainForm_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        SaveAppSettings()
        SaveFormSettings()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Appends rather than replaces, relying on Load running once per form instance.
        mnuVersion.Text = mnuVersion.Text & Me.AppVersion
        ' Form settings are read first, which also captures settingsVersion before the About
        ' dialog can be opened.
        LoadFormSettings()
        LoadAppSettings()
    End Sub
#End Region

    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        Dim frmAbout As New AboutForm
        frmAbout.ShowCustomInfo = True
        frmAbout.ShowAdditionalInfo = True
        frmAbout.ShowSystemInfoButton = True
        ' Combines three version strings: the About box's own code version, its assembly info
        ' version, and the settings class version captured at load.
        frmAbout.AdditionalInfo = _
            "Reuse this WinForms Utility Template as a starting point for your own applications. " & vbCrLf & vbCrLf _
            & "About=v" & frmAbout.CodeVersion _
            & ". AssemblyInfo=v" & frmAbout.AssemblyInfoVersion _
            & ". Settings=v" & settingsVersion & "."
        frmAbout.ShowDialog(Me)
    End Sub

    Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click
        MessageBox.Show("Options Dialog goes here.", "Tools | Options menu handler", _
            MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#Region " Button, CheckBox, MenuItem Handlers "

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        LoadAppSettings()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        SaveAppSettings()
    End Sub

    Private Sub chkShowInstructions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowInstructions.CheckedChanged
        lblInstructions.Visible = chkShowInstructions.Checked
    End Sub

#End Region

#Region " Load & Save Settings "

    ' Load the Form's settings
    Private Sub LoadFormSettings()
        Dim appSettings As New Settings.AppSettings(kbAlwaysUseIsoStorage)
        Dim winState As Integer

        With appSettings
            ' A missing key returns -1, and only positive values are applied, so a stored 0 is
            ' skipped too; for example, a saved Left of 0 leaves the designer position in place.
            winState = .GetSettingInt(ksFormSettings, ksFormLeft, -1)
            If winState > 0 Then Me.Left = winState

            winState = .GetSettingInt(ksFormSettings, ksFormTop, -1)
            If winState > 0 Then Me.Top = winState

            winState = .GetSettingInt(ksFormSettings, ksFormWidth, -1)
            If winState > 0 Then Me.Width = winState

            winState = .GetSettingInt(ksFormSettings, ksFormHeight, -1)
            If winState > 0 Then Me.Height = winState

            ' FormWindowState.Normal is 0, so only Minimized (1) or Maximized (2) are restored; a
            ' saved Normal keeps the form's default state.
            winState = .GetSettingInt(ksFormSettings, ksFormWindowState, -1)
            If winState > 0 Then Me.WindowState = CType(winState, FormWindowState)
        End With

        settingsVersion = appSettings.CodeVersion
        appSettings = Nothing
    End Sub

    ' Save the Form's settings
    Private Sub SaveFormSettings()
        Dim appSettings As New Settings.AppSettings(kbAlwaysUseIsoStorage)

        With appSettings
            ' Window state is always written, but bounds only in Normal state, so closing while
            ' maximized keeps the last restored size instead of the full-screen one.
            .SaveSettingInt(ksFormSettings, ksFormWindowState, CInt(Me.WindowState))

            If Me.WindowState = FormWindowState.Normal Then
                .SaveSettingInt(ksFormSettings, ksFormLeft, Me.Left)
                .SaveSettingInt(ksFormSettings, ksFormTop, Me.Top)
                .SaveSettingInt(ksFormSettings, ksFormWidth, Me.Width)
                .SaveSettingInt(ksFormSettings, ksFormHeight, Me.Height)
            End If

            .SaveSettingsFile()
        End With

        appSettings = Nothing
    End Sub

    ' Load the app's settings
    Private Sub LoadAppSettings()
        Dim appSettings As New Settings.AppSettings(kbAlwaysUseIsoStorage)

        With appSettings
            ' The title falls back to the default text when nothing is stored, and the form
            ' caption then follows the text box.
            txtTitleBar.Text = .GetSettingStr(ksAppSettings, ksAppTitleBarText, ksAppTitleDefault)
            Me.Text = txtTitleBar.Text

            lblInstructions.Visible = .GetSettingBool(ksAppSettings, ksAppShowInstructions, kbAppSIDefault)
            ' Setting Checked raises CheckedChanged, which assigns the label visibility again to
            ' the same value.
            chkShowInstructions.Checked = lblInstructions.Visible
        End With

        appSettings = Nothing
    End Sub

    ' Save the App settings
    Private Sub SaveAppSettings()
        ' Besides persisting, this applies the entered title and checkbox state to the form, so
        ' Apply takes effect immediately.
        Dim appSettings As New Settings.AppSettings(kbAlwaysUseIsoStorage)

        With appSettings
            .SaveSettingStr(ksAppSettings, ksAppTitleBarText, txtTitleBar.Text)
            Me.Text = txtTitleBar.Text

            .SaveSettingBool(ksAppSettings, ksAppShowInstructions, chkShowInstructions.Checked)
            lblInstructions.Visible = chkShowInstructions.Checked

            ' to keep high traffic area's IO down, only save settings file when required
            .SaveSettingsFile()
        End With

        appSettings = Nothing
    End Sub
#End Region

End Class
