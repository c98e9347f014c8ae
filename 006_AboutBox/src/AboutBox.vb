Imports Microsoft.Win32

''' <summary>
''' Little About Dialog to display pretty / useful information
''' </summary>
Partial Public Class AboutBox

    ''' <summary>
    ''' Used to version the Designer, in case, of future incompatibility
    ''' </summary>
    Public CodeVersion As String = "1.0.0.3"  'Added Date 6/14/2005

    ''' <summary>
    ''' Reads from the executables Assembly Description
    ''' </summary>
    Private assemAttrib As AssemblyInfo.Reader

#Region "Constructor"
    ''' <summary>
    ''' SetFieldDefaults must run after InitializeComponent, because the property setters write
    ''' into labels that are created there.
    ''' </summary>
    Public Sub New()
        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

        'Get Program description used in our Description at runtime
        SetFieldDefaults()
    End Sub
#End Region

#Region "Event Methods"
    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'If we have an Owner, use its icon for the Form
        If Not IsNothing(Owner) Then
            ' Owner is only set when the dialog is shown with an owner, for example
            ' ShowDialog(owner). Otherwise the form keeps its own icon.
            Me.Icon = Owner.Icon
        End If
    End Sub

    Private Sub butOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Close()
    End Sub

    Private Sub btnSysInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSysInfo.Click
        ShowSysInfo()
    End Sub
#End Region

#Region "Properties Around the Text of our Dialog"
    'These properties allow runtime access to the form to allow your program to
    ' display useful info as needed

    ''' <summary>
    ''' Set / Get the Main Form Text
    ''' </summary>
    Public Property TitleBarText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            ' Setters trim the text, so a value of Nothing throws here. The same applies to
            ' the other text setters.
            Me.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Set / Get the Application Info 
    ''' </summary>
    Public Property ApplicationInfo() As String
        Get
            Return lblApplicationInfo.Text
        End Get
        Set(ByVal value As String)
            lblApplicationInfo.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Set / Get the Version Info
    ''' </summary>
    Public Property VersionInfo() As String
        Get
            Return lblVersionInfo.Text
        End Get
        Set(ByVal value As String)
            lblVersionInfo.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Set / Get the Copyright
    ''' </summary>
    Public Property CopyrightInfo() As String
        Get
            Return lblCopyrightInfo.Text
        End Get
        Set(ByVal value As String)
            lblCopyrightInfo.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Set / Get the CustomInfo label - Also used for the trademark info if it exists
    ''' </summary>
    Public Property CustomInfo() As String
        Get
            Return lblCustomInfo.Text
        End Get
        Set(ByVal value As String)
            lblCustomInfo.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Allow label to be Hidden / Unhidden on form
    ''' </summary>
    Public Property ShowCustomInfo() As Boolean
        Get
            Return lblCustomInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            lblCustomInfo.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Set / Get the AdditionalInfo / Trademark label
    ''' </summary>
    Public Property AdditionalInfo() As String
        Get
            Return lblAdditionalInfo.Text
        End Get
        Set(ByVal value As String)
            lblAdditionalInfo.Text = value.Trim()
        End Set
    End Property

    ''' <summary>
    ''' Allow label to be Hidden / Unhidden on form
    ''' </summary>
    Public Property ShowAdditionalInfo() As Boolean
        Get
            Return lblAdditionalInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            lblAdditionalInfo.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Show / Hide the System Information Button
    ''' </summary>
    Public Property ShowSystemInfoButton() As Boolean
        Get
            Return btnSysInfo.Visible
        End Get
        Set(ByVal value As Boolean)
            btnSysInfo.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Show / Hide the OK Button
    ''' </summary>
    Public Property ShowOKButton() As Boolean
        Get
            Return btnOK.Visible
        End Get
        Set(ByVal value As Boolean)
            btnOK.Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Use the attributes in the Assembly file to set the text on the form
    ''' </summary>
    Private Sub SetFieldDefaults()
        Dim assemAttrib As AssemblyInfo.Reader = New AssemblyInfo.Reader()

        ' When the assembly name is empty, no field is set and every label keeps its designer
        ' text.
        If assemAttrib.Name.Length > 0 Then
            If assemAttrib.Product.Length > 0 Then
                ' Product is preferred for the title bar, with the assembly name as the
                ' fallback. The same pattern applies to Title below.
                TitleBarText = "About " & assemAttrib.Product
            Else
                TitleBarText = "About " & assemAttrib.Name
            End If

            If assemAttrib.Title.Length > 0 Then
                ApplicationInfo = assemAttrib.Title
            Else
                ApplicationInfo = assemAttrib.Name
            End If

            If assemAttrib.Version.Length > 0 Then
                VersionInfo = "Version " & assemAttrib.Version
            Else
                ' Clears the label rather than leaving its designer text.
                VersionInfo = ""
            End If

            ' Copyright info
            CopyrightInfo = assemAttrib.Copyright

            'The Custom Info
            CustomInfo = ""
            ' Description is shown only when Company is present. With no company, the label is
            ' left empty.
            If assemAttrib.Company.Length > 0 Then
                CustomInfo = "This application was developed by " & assemAttrib.Company & "."
                If assemAttrib.Description.Length > 0 Then
                    CustomInfo = CustomInfo & vbCrLf & assemAttrib.Description
                End If
            End If

            ' The trademark goes into AdditionalInfo, not CustomInfo.
            If assemAttrib.Trademark.Length > 0 Then
                AdditionalInfo = "WARNING: " & assemAttrib.Trademark
            Else
                AdditionalInfo = ""
            End If
        End If
    End Sub
#End Region

#Region "System Info"
    Public Sub ShowSysInfo()
        Dim KeyValue As String
        Dim RegPath As String = String.Empty

        Try
            If GetHKLMValue("SOFTWARE\Microsoft\Shared Tools\MSINFO", "PATH", RegPath) Then
                KeyValue = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools\MSINFO\PATH"
            ElseIf GetHKLMValue("SOFTWARE\Microsoft\Shared Tools Location", "MSINFO", RegPath) Then
                ' This key holds a folder rather than the full path, so the executable name is
                ' appended. The first key already holds the full path.
                RegPath &= "\MSINFO32.EXE"
                KeyValue = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools Location\MSINFO"
            Else
                KeyValue = "MSInfo Registry Entries not found"
            End If

            ' RegPath stays empty when neither key gave a value. In that case KeyValue already
            ' says the entries were not found, and only the message box runs.
            If RegPath.Length > 0 Then
                If System.IO.File.Exists(RegPath) Then
                    ' With Wait set to False, Shell returns at once, so the About box stays
                    ' responsive while System Information runs. Return skips the message box.
                    Shell(RegPath, AppWinStyle.NormalFocus, False, -1)
                    Return
                End If
                KeyValue = "MSInfo path not found"
            End If
            MessageBox.Show("System Information is unavailable at this time (" & KeyValue & ").", "AboutBox", MessageBoxButtons.OK)
        Catch ex As Exception
            ' Error details go only to the console. The user sees a generic message.
            Console.WriteLine("ShowSysInfo - Error: " & ex.Message.ToString())
            MessageBox.Show("System Information is unavailable at this time (error reading registry).", "AboutBox", MessageBoxButtons.OK)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a specified registry key from the HKEY_LOCAL_MACHINE hive
    ''' </summary>
    ''' <param name="KeyName">Full path to the Registry key to read</param>
    ''' <param name="SubKeyRef">Name of the specific value to return</param>
    ''' <param name="KeyVal">Most be set to empty string ByRef</param>
    ''' <returns>True on success, False on any failure</returns>
    Private Function GetHKLMValue(ByVal KeyName As String, ByVal SubKeyRef As String, ByRef KeyVal As String) As Boolean
        ' KeyVal must not be Nothing on entry, because its Length is read after the Try. If
        ' the key is missing, OpenSubKey returns Nothing and the failing GetValue call is
        ' caught, so KeyVal keeps the value it had on entry.
        Dim baseRegistryKey As RegistryKey = Registry.LocalMachine
        Try
            Dim rk As RegistryKey = baseRegistryKey.OpenSubKey(KeyName)
            KeyVal = CStr(rk.GetValue(SubKeyRef, String.Empty))
            rk.Close()
        Catch ex As Exception
            Console.WriteLine("GetKeyValue - Error: " & ex.Message.ToString())
        End Try

        ' A value that exists but is empty counts as failure, the same as a missing key or
        ' value.
        If KeyVal.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

End Class
