Imports System.Reflection

Public Class AssemblyReader
    Public CodeVersion As String = "1.0.0.2"
    'Declare the structure to hold the attributes
    Private Structure AssemblyAttributes
        Dim Name As String
        Dim Title As String
        Dim Description As String
        Dim Product As String
        Dim Version As String
        Dim Company As String
        Dim Copyright As String
        Dim Trademark As String
    End Structure

    'This is holding the attributes internally for the object to keep them a secret
    Private m_aaStorage As AssemblyAttributes

    'The public properties as they are accessed by the countless
    'developers who will eventually use this control

    'Note the Trim function that really just protects the developer from himself
    Public Property Name() As String
        Get
            Return m_aaStorage.Name
        End Get
        Set(ByVal Value As String)
            ' Trim throws on Nothing, so assigning Nothing to any of these properties raises
            ' NullReferenceException rather than storing it.
            m_aaStorage.Name = Value.Trim
        End Set
    End Property
    Public Property Title() As String
        Get
            Return m_aaStorage.Title
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Title = Value.Trim
        End Set
    End Property
    Public Property Description() As String
        Get
            Return m_aaStorage.Description
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Description = Value.Trim
        End Set
    End Property
    Public Property Product() As String
        Get
            Return m_aaStorage.Product
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Product = Value.Trim
        End Set
    End Property
    Public Property Version() As String
        Get
            Return m_aaStorage.Version
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Version = Value.Trim
        End Set
    End Property
    Public Property Company() As String
        Get
            Return m_aaStorage.Company
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Company = Value.Trim
        End Set
    End Property
    Public Property Copyright() As String
        Get
            Return m_aaStorage.Copyright
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Copyright = Value.Trim
        End Set
    End Property
    Public Property Trademark() As String
        Get
            Return m_aaStorage.Trademark
        End Get
        Set(ByVal Value As String)
            m_aaStorage.Trademark = Value.Trim
        End Set
    End Property
    Public Sub New()
        ' The attributes are read once, here. Later property sets change only this instance, not
        ' the assembly.
        GetAssemblyAttributes()
    End Sub
    'Private method to gather the attributes
    Private Sub GetAssemblyAttributes()
        ' Errors are caught inside, so creating the object never throws from reading attributes.
        Try
            'Capture attributes to internal memory to protect the value
            'object
            Dim asmAsm As [Assembly] = [Assembly].GetEntryAssembly()
            Dim strFullName As String = asmAsm.FullName, i As Integer
            Dim asmCompany As AssemblyCompanyAttribute, _
                asmCopyright As AssemblyCopyrightAttribute, _
                asmDescription As AssemblyDescriptionAttribute, _
                asmProduct As AssemblyProductAttribute, _
                asmTitle As AssemblyTitleAttribute, _
                asmTrademark As AssemblyTrademarkAttribute
            Dim _Atts As Object()
            Dim AttType As String
            'Capture full name and version number
            Dim nv() As String = strFullName.Split(CType(",", Char))
            Name = nv(0)
            Version = nv(1).Split(CType("=", Char))(1)
            'Let's iterate thru the attributes, pulling out the ones
            'we need
            _Atts = asmAsm.GetCustomAttributes(False)
            For i = 0 To _Atts.Length - 1
                'Get the current custom attribute as a string to see its type
                AttType = _Atts(i).GetType.ToString
                'Since all are inherited from assembly attribute, we can extract it accordingly
                If AttType = "System.Reflection.AssemblyCompanyAttribute" Then
                    asmCompany = CType(_Atts(i), AssemblyCompanyAttribute)
                    Company = asmCompany.Company.ToString
                ElseIf AttType = "System.Reflection.AssemblyCopyrightAttribute" Then
                    asmCopyright = CType(_Atts(i), AssemblyCopyrightAttribute)
                    Copyright = asmCopyright.Copyright.ToString
                ElseIf AttType = "System.Reflection.AssemblyDescriptionAttribute" Then
                    asmDescription = CType(_Atts(i), AssemblyDescriptionAttribute)
                    Description = asmDescription.Description.ToString
                ElseIf AttType = "System.Reflection.AssemblyProductAttribute" Then
                    asmProduct = CType(_Atts(i), AssemblyProductAttribute)
                    Product = asmProduct.Product.ToString
                ElseIf AttType = "System.Reflection.AssemblyTrademarkAttribute" Then
                    asmTrademark = CType(_Atts(i), AssemblyTrademarkAttribute)
                    Trademark = asmTrademark.Trademark.ToString
                ElseIf AttType = "System.Reflection.AssemblyTitleAttribute" Then
                    asmTitle = CType(_Atts(i), AssemblyTitleAttribute)
                    Title = asmTitle.Title.ToString
                End If
            Next i
        Catch
            ' An empty Name marks a failed read. GetEntryAssembly returns Nothing when the
            ' assembly was loaded from unmanaged code, so FullName throws and lands here.
            ' Properties set before the error keep their values.
            Name = ""
        End Try
    End Sub
End Class
