Option Strict Off
Option Explicit On 

Imports System
Imports System.Reflection

Public Class Reader
    Public CodeVersion As String = "1.0.0.5"

    '------------------------------------------------------------------------
    ' Local Instance Variables
    '------------------------------------------------------------------------
    Private m_sName As String = String.Empty
    ''' <summary>
    ''' Each backing field starts as String.Empty, so a getter returns "" rather than Nothing for
    ''' any attribute the assembly does not carry.
    ''' </summary>
    Private m_sTitle As String = String.Empty
    Private m_sDescription As String = String.Empty
    Private m_sProduct As String = String.Empty
    Private m_sVersion As String = String.Empty
    Private m_sCompany As String = String.Empty
    Private m_sCopyright As String = String.Empty
    Private m_sTrademark As String = String.Empty
    Private m_sLocation As String = String.Empty

    '------------------------------------------------------------------------
    ' Constructor
    '------------------------------------------------------------------------
    Public Sub New()
        ' All reading happens here, and the Boolean result is discarded. A failure is reported in
        ' a message box, and construction still completes with whatever fields were filled before
        ' the error.
        GetAssemblyAttributes()
    End Sub

    '------------------------------------------------------------------------
    ' Properties
    '------------------------------------------------------------------------
    Public Property Name() As String
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            ' Every setter calls Trim on its value, so assigning Nothing throws a
            ' NullReferenceException instead of storing an empty value.
            m_sName = Value.Trim()
        End Set
    End Property

    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value.Trim()
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_sDescription
        End Get
        Set(ByVal Value As String)
            m_sDescription = Value.Trim()
        End Set
    End Property

    Public Property Product() As String
        Get
            Return m_sProduct
        End Get
        Set(ByVal Value As String)
            m_sProduct = Value.Trim()
        End Set
    End Property

    Public Property Version() As String
        Get
            Return m_sVersion
        End Get
        Set(ByVal Value As String)
            m_sVersion = Value.Trim
        End Set
    End Property

    Public Property Company() As String
        Get
            Return m_sCompany
        End Get
        Set(ByVal Value As String)
            m_sCompany = Value.Trim
        End Set
    End Property

    Public Property Copyright() As String
        Get
            Return m_sCopyright
        End Get
        Set(ByVal Value As String)
            m_sCopyright = Value.Trim
        End Set
    End Property

    Public Property Trademark() As String
        Get
            Return m_sTrademark
        End Get
        Set(ByVal Value As String)
            m_sTrademark = Value.Trim
        End Set
    End Property

    Public Property Location() As String
        Get
            Return m_sLocation
        End Get
        Set(ByVal Value As String)
            Dim sLocation As String = Value.Trim
            ' Keeps only the folder part of the path, without the trailing separator, so
            ' "C:\App\Prog.exe" becomes "C:\App" (and "/app/Prog.exe" "/app"). The value must
            ' contain the platform's directory separator, or Substring gets a length of -1 and throws.
            m_sLocation = sLocation.Substring(0, sLocation.LastIndexOf(System.IO.Path.DirectorySeparatorChar))

        End Set
    End Property

    Private Function GetAssemblyAttributes() As Boolean
        Dim bReturn As Boolean
        Dim sAttribute As String
        Try
            ' GetEntryAssembly can return Nothing, for example under an unmanaged host. The
            ' FullName access on the next line then throws, and the Catch block below handles it.
            Dim objAssembly As Assembly = Assembly.GetEntryAssembly()
            Dim sAsmFullName As String = objAssembly.FullName
            Dim oAttributes() As Object
            Dim oAttribute As Object

            '----------------------------------------------------------------
            ' Parse FullName to obtain the assembly's name and
            ' current version
            '----------------------------------------------------------------
            Dim saFullName() As String = sAsmFullName.Split(New [Char]() {","c})
            Name = saFullName(0)
            Version = saFullName(1).Split(New [Char]() {"="c})(1)

            '----------------------------------------------------------------
            ' Get all the custom AssemblyInfo attributes from this program
            '----------------------------------------------------------------
            oAttributes = objAssembly.GetCustomAttributes(False)
            Dim iAttributes As Integer = oAttributes.Length
            Dim i As Integer
            For i = 0 To iAttributes - 1
                oAttribute = oAttributes(i)
                ' Matching is done on the exact type name string, so only these six framework
                ' attribute types are recognised; any other attribute is skipped. If the same
                ' attribute type appeared more than once, the last one read would win.
                sAttribute = oAttribute.GetType.ToString()
                If sAttribute = "System.Reflection.AssemblyCompanyAttribute" Then
                    Dim objCoAttribute As AssemblyCompanyAttribute
                    objCoAttribute = CType(oAttributes(i), AssemblyCompanyAttribute)
                    Company = objCoAttribute.Company.ToString()
                ElseIf sAttribute = "System.Reflection.AssemblyCopyrightAttribute" Then
                    Dim objCrAttribute As AssemblyCopyrightAttribute
                    objCrAttribute = CType(oAttributes(i), AssemblyCopyrightAttribute)
                    Copyright = objCrAttribute.Copyright.ToString()
                ElseIf sAttribute = "System.Reflection.AssemblyDescriptionAttribute" Then
                    Dim objDesAttribute As AssemblyDescriptionAttribute
                    objDesAttribute = CType(oAttributes(i), AssemblyDescriptionAttribute)
                    Description = objDesAttribute.Description.ToString()
                ElseIf sAttribute = "System.Reflection.AssemblyProductAttribute" Then
                    Dim objProAttribute As AssemblyProductAttribute
                    objProAttribute = CType(oAttributes(i), AssemblyProductAttribute)
                    Product = objProAttribute.Product.ToString()
                ElseIf sAttribute = "System.Reflection.AssemblyTrademarkAttribute" Then
                    Dim objTrAttribute As AssemblyTrademarkAttribute
                    objTrAttribute = CType(oAttributes(i), AssemblyTrademarkAttribute)
                    Trademark = objTrAttribute.Trademark.ToString()
                ElseIf sAttribute = "System.Reflection.AssemblyTitleAttribute" Then
                    Dim objTlAttribute As AssemblyTitleAttribute
                    objTlAttribute = CType(oAttributes(i), AssemblyTitleAttribute)
                    Title = objTlAttribute.Title.ToString()
                End If
            Next i

            ' A full, unrestricted file I/O demand is made before reading the path on disk. This
            ' demand is stricter than reading this one file would need.
            Dim ioPermission As New System.Security.Permissions.FileIOPermission(Security.Permissions.PermissionState.Unrestricted)
            ' When the demand fails, Location keeps its empty default, and the method still
            ' returns True.
            If CheckPermission(ioPermission) Then
                Dim sLocation As String = objAssembly.Location.ToString()
                ' If the path has no directory separator, the Location setter throws. The error
                ' lands in the Catch below after all the attribute properties have already been
                ' set.
                Location = sLocation
            End If

            bReturn = True
        Catch myError As System.Exception
            ' Only Name is reset on failure. Version and any attributes read before the exception
            ' keep their values, so callers cannot use an empty Name alone to judge whether the
            ' other properties are complete.
            MsgBox("GetAssemblyAttributes - Error: " & myError.ToString)
            Name = ""
            bReturn = False
        End Try
        Return bReturn
    End Function

    ''' <summary>
    ''' Returns True when Demand completes and False only for a SecurityException. Any other
    ''' exception thrown by Demand propagates to the caller's Catch block.
    ''' </summary>
    Private Function CheckPermission(ByVal RequestedPermission As System.Security.IPermission) As Boolean
        Try
            ' Demand the permission passed into this routine, 
            ' to see whether the calling code has been granted
            ' that permission
            RequestedPermission.Demand()
        Catch exRequired As System.Security.SecurityException
            ' The exception is thrown if the correct permissions 
            ' are not granted for the operation; because the
            ' permission demand was unsuccessful, return false.
            Return False
        End Try
        ' permission demand was successful, return True.
        Return True
    End Function

End Class
