Imports System.Reflection
Imports System.Security.Permissions
Imports System.Security
Imports AssemblyInfo

Public Class AboutBox

    Public CodeVersion As String = "1.0.3.4"
    ''' <summary>
    ''' Set from the reader's CodeVersion during SetFieldDefaults.
    ''' </summary>
    Public AssemblyInfoVersion As String
    Private assemAttrib As AssemblyInfo.Reader


    Public Sub New()
        InitializeComponent()
        ' Must follow InitializeComponent, because the defaults are written into labels and
        ' buttons that InitializeComponent creates.
        SetFieldDefaults()
    End Sub


    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A dialog shown with an owner takes the owner's icon; without one it keeps its own.
        If Not IsNothing(Owner) Then Icon = Owner.Icon
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

    Private Sub btnSysInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSysInfo.Click
        ShowSysInfo()
    End Sub


    ' Form UI Text Properties
    '========================
    Public Property TitleBarText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            ' Callers must pass a non-Nothing string here and in the other text setters, since
            ' Trim is called on the value.
            Me.Text = Value.Trim()
        End Set
    End Property

    Public Property ApplicationInfo() As String
        Get
            Return lblApplicationInfo.Text
        End Get
        Set(ByVal Value As String)
            lblApplicationInfo.Text = Value.Trim()
        End Set
    End Property

    Public Property VersionInfo() As String
        Get
            Return lblVersionInfo.Text
        End Get
        Set(ByVal Value As String)
            lblVersionInfo.Text = Value.Trim()
        End Set
    End Property

    Public Property CopyrightInfo() As String
        Get
            Return lblCopyrightInfo.Text
        End Get
        Set(ByVal Value As String)
            lblCopyrightInfo.Text = Value.Trim()
        End Set
    End Property

    Public Property CustomInfo() As String
        Get
            Return lblCustomInfo.Text
        End Get
        Set(ByVal Value As String)
            lblCustomInfo.Text = Value.Trim()
        End Set
    End Property

    Public Property ShowCustomInfo() As Boolean
        Get
            Return lblCustomInfo.Visible
        End Get
        Set(ByVal Value As Boolean)
            lblCustomInfo.Visible = Value
        End Set
    End Property

    Public Property AdditionalInfo() As String
        Get
            Return lblAdditionalInfo.Text
        End Get
        Set(ByVal Value As String)
            lblAdditionalInfo.Text = Value.Trim()
        End Set
    End Property

    Public Property ShowAdditionalInfo() As Boolean
        Get
            Return lblAdditionalInfo.Visible
        End Get
        Set(ByVal Value As Boolean)
            lblAdditionalInfo.Visible = Value
        End Set
    End Property

    Public Property ShowSystemInfoButton() As Boolean
        Get
            Return btnSysInfo.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnSysInfo.Visible = Value
            ' Showing the button re-checks registry permission; hiding it leaves Enabled
            ' unchanged.
            If Value = True Then
                btnSysInfo.Enabled = HasRegistryPermissions()
            End If
        End Set
    End Property

    Public Property ShowOKButton() As Boolean
        Get
            Return btnOK.Visible
        End Get
        Set(ByVal Value As Boolean)
            btnOK.Visible = Value
        End Set
    End Property


    Private Sub SetFieldDefaults()

        Dim sCustInfoPad As String = String.Empty
        Dim asm As New AssemblyInfo.Reader
        AssemblyInfoVersion = asm.CodeVersion

        ' Label defaults are applied only when the reader reports a non-empty name; otherwise the
        ' designer text stays, although the button check below still runs.
        If asm.Name.Length > 0 Then
            If asm.Product.Length > 0 Then
                ' Product wins over Name, so a Product of "Foo" gives the title "About Foo".
                Me.TitleBarText = "About " & asm.Product
            Else
                Me.TitleBarText = "About " & asm.Name
            End If
            If asm.Title.Length > 0 Then
                Me.ApplicationInfo = asm.Title
            Else
                Me.ApplicationInfo = asm.Name
            End If
            If asm.Version.Length > 0 Then
                Me.VersionInfo = "Version " & asm.Version
            Else
                Me.VersionInfo = ""
            End If
            Me.CopyrightInfo = asm.Copyright
            Me.CustomInfo = ""
            If asm.Company.Length > 0 Then
                Me.CustomInfo = "This application was developed by " & asm.Company & "."
                If asm.Description.Length > 0 Then
                    Me.CustomInfo &= vbCrLf & asm.Description
                End If
            End If
            ' The blank-line pad is added only when company text precedes the location. With
            ' company X and no description, the result is "This application was developed by X."
            ' followed by two line breaks and "Assembly Location: …".
            If Me.CustomInfo.Length > 0 Then
                sCustInfoPad = vbCrLf & vbCrLf
            End If
            If asm.Location.Length > 0 Then
                Me.CustomInfo &= sCustInfoPad & "Assembly Location: " & asm.Location
            Else
                Me.CustomInfo &= sCustInfoPad & "Assembly Location: <unknown>"
            End If
            If asm.Trademark.Length > 0 Then
                ' Any trademark text is shown in the additional info label prefixed with "WARNING:
                ' ".
                Me.AdditionalInfo = "WARNING: " & asm.Trademark
            Else
                Me.AdditionalInfo = ""
            End If
        End If

        ' Depends on the button's visibility as set in the designer, because the
        ' ShowSystemInfoButton setter has not been called at this point.
        If Me.ShowSystemInfoButton Then
            btnSysInfo.Enabled = HasRegistryPermissions()
        End If

    End Sub

    ' Utility to check Security Permissions
    '======================================
    Private Function CheckPermission(ByVal RequestedPermission As IPermission) As Boolean
        Dim bSufficientPermissions As Boolean
        Try
            ' Demand throws SecurityException when a caller on the stack lacks the permission;
            ' other exception types are not caught here and reach the caller.
            RequestedPermission.Demand()
        Catch ex As SecurityException
            CheckPermission = False
            Exit Function
        End Try

        bSufficientPermissions = True
        Return bSufficientPermissions
    End Function

    Private Function HasRegistryPermissions() As Boolean

        ' An unrestricted permission is demanded, which is broader than read access to the two
        ' keys ShowSysInfo uses.
        Dim regPermission As New RegistryPermission(PermissionState.Unrestricted)
        Return CheckPermission(regPermission)

    End Function

    ' Launch the MS System Information Utility
    '=========================================
    Public Sub ShowSysInfo()
        Dim sHoldSysInfo As String = String.Empty
        Dim sHoldPath As String = String.Empty
        Dim ErrText As String = String.Empty

        Try

            ' If you're running under Windows NT registry path is:
            If GetHKLMValue("SOFTWARE\Microsoft\Shared Tools\MSINFO", "PATH", sHoldSysInfo) Then
                sHoldPath = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools\MSINFO\PATH"

            ElseIf GetHKLMValue("SOFTWARE\Microsoft\Shared Tools Location", "MSINFO", sHoldSysInfo) Then
                ' This key holds a folder rather than a file, so the executable name is appended.
                sHoldSysInfo = sHoldSysInfo & "\MSINFO32.EXE"
                sHoldPath = "Reg path: HKLM\SOFTWARE\Microsoft\Shared Tools Location\MSINFO"

            Else
                ErrText = "MSInfo Registry Entries not found"
            End If

            ' If a value was found but no file exists there, the message reports a missing path;
            ' if neither key gave a value, ErrText comes from the branch above.
            If (sHoldSysInfo.Length > 0) Then
                If System.IO.File.Exists(sHoldSysInfo) Then
                    ' Shell starts the process and returns without waiting for it, and the Return
                    ' skips the unavailable message.
                    Shell(sHoldSysInfo, AppWinStyle.NormalFocus)
                    Return
                End If
                ErrText = "MSInfo path not found"
            End If

            MessageBox.Show("System Information is unavailable at this time (" & ErrText & ").", "AboutBox", MessageBoxButtons.OK)

        Catch ex As Exception
            ' Failures are only written to the console, with no dialog shown to the user.
            Console.WriteLine("ShowSysInfo - Error: " & ex.Message.ToString)
        End Try

    End Sub

    ' Registry Access Utility
    '========================
    Private Function GetHKLMValue(ByVal KeyName As String, ByVal SubKeyRef As String, ByRef KeyVal As String) As Boolean
        Dim rk As Microsoft.Win32.RegistryKey
        Dim subKey As Microsoft.Win32.RegistryKey

        ' Lookups are always under HKEY_LOCAL_MACHINE; KeyName is a path relative to that root.
        rk = Microsoft.Win32.Registry.LocalMachine
        Try
            ' Open a subKey as readOnly
            subKey = rk.OpenSubKey(KeyName)

            ' Get a specific key
            KeyVal = CStr(subKey.GetValue(SubKeyRef, String.Empty))
            ' If the key is absent, OpenSubKey returns Nothing and the GetValue call throws, so
            ' control lands in the Catch with KeyVal unchanged.
            subKey.Close()

        Catch ex As Exception
            Console.WriteLine("GetKeyValue - Error: " & ex.Message.ToString)
        End Try

        ' A non-empty value returns True. If KeyVal is Nothing, execution falls off the end and
        ' returns the default False; ShowSysInfo passes String.Empty, so in practice it reaches
        ' the length test.
        If Not (IsNothing(KeyVal)) Then
            If KeyVal.Length > 0 Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

End Class
