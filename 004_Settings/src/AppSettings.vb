' Keeps application settings in an XML document whose ApplicationSettings root holds Section
' elements, each named by a Name attribute and holding Key elements with Name and Value
' attributes. Constructors and LoadSettingsFile choose a location through _MakeXMLFilespec, which
' also decides between a plain file and per-user isolated storage, and then _LoadXMLFile parses
' that location into mXmlDocument. Getters read only the in-memory document and fall back to a
' caller default when _GetSetting returns the NOTFOUND sentinel. Setters and DeleteKey edit the
' document and set mIsDirty, and nothing reaches storage until SaveSettingsFile runs. Load and
' save errors are written to Debug output rather than raised.
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Security
Imports System.Security.Permissions
Imports System.Xml

Public Class AppSettings
    Public CodeVersion As String = "1.0.2.0"
    ''' <summary>
    ''' Holds either a full file path or an isolated storage name, depending on the mode chosen when
    ''' it was computed.
    ''' </summary>
    Dim m_sXMLFileName As String
    Dim mXmlDocument As XmlDocument
    ''' <summary>
    ''' Used only in isolated storage mode; it is opened on demand and closed and cleared after each
    ''' load or save.
    ''' </summary>
    Dim mSettingsStream As Stream
    ''' <summary>
    ''' Set by every successful edit and cleared only after a save completes without an exception.
    ''' </summary>
    Dim mIsDirty As Boolean = False
    ''' <summary>
    ''' Recomputed by each _MakeXMLFilespec call and then drives both _LoadXMLFile and _SaveXMLFile;
    ''' a full path given to _LoadSettingsFilename skips that call and keeps the previous value.
    ''' </summary>
    Private mbUseIsoStorage As Boolean = False
    ''' <summary>
    ''' The caller's request, fixed at construction; _MakeXMLFilespec forces isolated storage
    ''' whenever it is True.
    ''' </summary>
    Private mbInitUseIsoStorage As Boolean = False
    ''' <summary>
    ''' Sentinel returned by _GetSetting for a missing document, section or key, so a stored value
    ''' equal to this text also reads as missing.
    ''' </summary>
    Const NOTFOUND As String = "<<nothing>>"
    '========================================================================================
    Public Sub New()
        MyBase.New()
        _LoadSettingsDefault()
    End Sub
    Public Sub New(ByVal AlwaysUseIsoStorage As Boolean)
        MyBase.New()
        ' Must be assigned before loading, because _MakeXMLFilespec reads it while building the
        ' path.
        mbInitUseIsoStorage = AlwaysUseIsoStorage
        _LoadSettingsDefault()
    End Sub
    Public Sub New(ByVal AppName As String)
        MyBase.New()
        _LoadSettingsAppName(AppName)
    End Sub
    Public Sub New(ByVal AlwaysUseIsoStorage As Boolean, ByVal AppName As String)
        MyBase.New()
        mbInitUseIsoStorage = AlwaysUseIsoStorage
        _LoadSettingsAppName(AppName)
    End Sub
    Public Sub New(ByVal AppName As String, ByVal SettingsFile As String)
        MyBase.New()
        _LoadSettingsFilename(SettingsFile)
    End Sub
    Public Sub New(ByVal AlwaysUseIsoStorage As Boolean, ByVal AppName As String, ByVal SettingsFile As String)
        MyBase.New()
        mbInitUseIsoStorage = AlwaysUseIsoStorage
        _LoadSettingsFilename(SettingsFile)
    End Sub
    '========================================================================================
    Public Property XMLFileName() As String
        Get
            Return (m_sXMLFileName)
        End Get
        Set(ByVal Value As String)
            m_sXMLFileName = Value.Trim
        End Set
    End Property
    '========================================================================================
    Public Sub DeleteKey(ByVal SectionName As String, ByVal KeyName As String)
        Dim SectionNode As XmlNode
        Dim KeyNode As XmlNode
        ' Finds the first Section anywhere in the document with a matching Name.
        SectionNode = mXmlDocument.SelectSingleNode("//Section[@Name='" & SectionName & "']")
        If SectionNode Is Nothing Then
            Exit Sub
        Else
            ' An empty KeyName removes the whole section, and KeyName must not be Nothing because
            ' its Length is read.
            If KeyName.Length = 0 Then 'delete the whole section
                With mXmlDocument.DocumentElement
                    ' RemoveChild needs the section to be a direct child of the root, which holds
                    ' for every section _SaveSetting creates.
                    .RemoveChild(SectionNode)
                End With
            Else ' delete just this key
                ' The descendant axis matches keys at any depth, but RemoveChild below succeeds
                ' only for a direct child of the section.
                KeyNode = SectionNode.SelectSingleNode("descendant::Key[@Name='" & KeyName & "']")
                If KeyNode Is Nothing Then
                    Exit Sub
                Else
                    SectionNode.RemoveChild(KeyNode)
                End If
            End If
            ' Reached only when something was removed, so the early exits leave the dirty flag
            ' unchanged.
            mIsDirty = True
            KeyNode = Nothing
            SectionNode = Nothing
        End If
    End Sub
    '========================================================================================
    Public Function GetSectionNames() As String()
        Dim nCount As Integer
        Dim ra() As String
        Dim SectionNode As XmlNode
        Dim nodelist As XmlNodeList

        Try
            'select all Section nodes in the document
            nodelist = mXmlDocument.SelectNodes("//Section")
            If Not nodelist Is Nothing Then
                ' For zero matches SelectNodes gives an empty list, so ReDim ra(-1) yields a
                ' zero-length array rather than Nothing.
                ReDim ra(nodelist.Count - 1)
                For Each SectionNode In nodelist
                    ra(nCount) = SectionNode.Attributes("Name").Value
                    nCount += 1
                Next
            End If
            SectionNode = Nothing
            nodelist = Nothing
        Catch ex As Exception
            ' With no document loaded the exception leaves ra as Nothing; a section lacking a Name
            ' attribute stops the loop and leaves later slots empty, e.g. three sections with the
            ' second unnamed give a three-slot array with only slot 0 filled.
            Debug.WriteLine("GetSectionNames Error: " & ex.ToString)
        End Try
        Return (ra)
    End Function
    '========================================================================================
    Public Function GetSettingAll(ByVal SectionName As String) As String(,)
        Dim n As Integer
        Dim ra(,) As String
        Dim KeyNode As XmlNode
        Dim nodelist As XmlNodeList
        Dim SectionNode As XmlNode

        Try
            SectionNode = mXmlDocument.SelectSingleNode("//Section[@Name='" & SectionName & "']")
            If Not SectionNode Is Nothing Then
                nodelist = SectionNode.SelectNodes("descendant::Key")
                If Not nodelist Is Nothing Then
                    ' Column 0 holds the key name and column 1 its value, so two keys give ra(1,
                    ' 1) as the last cell.
                    ReDim ra(nodelist.Count - 1, 1)
                    For Each KeyNode In nodelist
                        ra(n, 0) = KeyNode.Attributes("Name").Value
                        ra(n, 1) = KeyNode.Attributes("Value").Value
                        n += 1
                    Next
                End If
            End If
            ' A missing section raises nothing and returns Nothing.
            nodelist = Nothing
            SectionNode = Nothing
        Catch ex As Exception
            Debug.WriteLine("GetSettingAll Error: " & ex.ToString)
        End Try
        Return (ra)
    End Function
    '========================================================================================
    Public Function GetSettingBool(ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As Boolean) As Boolean
        Dim retval As Boolean
        Dim str As String

        str = _GetSetting(SectionName, KeyName)
        If str = NOTFOUND Then
            retval = DefaultValue
        Else
            Try
                ' CBool accepts "True" or "False" in any case and numeric text, e.g. "0" gives
                ' False and "5" gives True.
                retval = CBool(str)
            Catch
                ' An unconvertible value yields False, not DefaultValue; only an absent key uses
                ' the default.
                retval = False
            End Try
        End If
        Return (retval)
    End Function
    '========================================================================================
    Public Function GetSettingInt(ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As Integer) As Integer
        Dim retval As Integer
        Dim str As String

        str = _GetSetting(SectionName, KeyName)
        If str = NOTFOUND Then
            retval = DefaultValue
        Else
            Try
                ' CInt rounds numeric text to the nearest even integer on a tie, e.g. "2.5" gives
                ' 2 and "3.5" gives 4, while "abc" falls to 0 below.
                retval = CInt(str)
            Catch
                retval = 0
            End Try
        End If
        Return (retval)
    End Function
    '========================================================================================
    Public Function GetSettingStr(ByVal SectionName As String, ByVal KeyName As String, ByVal DefaultValue As String) As String
        Dim str As String
        str = _GetSetting(SectionName, KeyName)
        If str = NOTFOUND Then
            str = DefaultValue
        End If
        ' Returns stored text unchanged, so an empty stored value is returned rather than the
        ' default.
        Return (str)
    End Function
    '========================================================================================
    Public Sub LoadSettingsFile()
        ' Reloading replaces the in-memory document, discarding edits not yet saved.
        _LoadSettingsDefault()
    End Sub
    Public Sub LoadSettingsFile(ByVal AppName As String)
        _LoadSettingsAppName(AppName)
    End Sub
    Public Sub LoadSettingsFile(ByVal AppName As String, ByVal SettingsFile As String)
        _LoadSettingsFilename(SettingsFile)
    End Sub
    '========================================================================================
    Public Sub SaveSettingBool(ByVal SectionName As String, ByVal KeyName As String, ByVal Setting As Boolean)
        Dim bool As String
        ' CStr writes "True" or "False", which GetSettingBool reads back through CBool.
        bool = CStr(Setting)
        _SaveSetting(SectionName, KeyName, bool)
    End Sub
    Public Sub SaveSettingBool(ByVal SectionName As String, ByVal KeyName As String, ByVal Setting As String)
        'bool as string could contain any string
        Dim chk As Boolean
        Try
            ' The string is stored only when CBool accepts it and is kept as given, e.g. "1" is
            ' saved as "1"; anything else is silently dropped.
            chk = CBool(Setting)
            _SaveSetting(SectionName, KeyName, Setting)
        Catch ex As Exception
        End Try
    End Sub
    '========================================================================================
    Public Sub SaveSettingInt(ByVal SectionName As String, ByVal KeyName As String, ByVal Setting As Integer)
        Dim int As String
        int = CStr(Setting)
        _SaveSetting(SectionName, KeyName, int)
    End Sub
    '========================================================================================
    Public Sub SaveSettingStr(ByVal SectionName As String, ByVal KeyName As String, ByVal Setting As String)
        _SaveSetting(SectionName, KeyName, Setting)
    End Sub
    '========================================================================================
    Public Sub SaveSettingsFile()
        ' Does nothing when no edit has been made since construction or since the last completed
        ' save.
        If mIsDirty Then
            _SaveXMLFile()
        End If
    End Sub
    '========================================================================================
    '========================================================================================
    Private Function _GetSetting(ByVal SectionName As String, ByVal KeyName As String) As String
        ' Lets every getter fall back to its default when no load has created a document.
        If mXmlDocument Is Nothing Then
            Return (NOTFOUND)
        End If
        Dim SectionNode As XmlNode
        SectionNode = mXmlDocument.SelectSingleNode("//Section[@Name='" & SectionName & "']")
        If SectionNode Is Nothing Then
            Return (NOTFOUND)
        End If

        Dim KeyNode As XmlNode
        KeyNode = SectionNode.SelectSingleNode("descendant::Key[@Name='" & KeyName & "']")
        If KeyNode Is Nothing Then
            Return (NOTFOUND)
        End If
        ' Assumes each Key element carries a Value attribute.
        Return (KeyNode.Attributes("Value").Value)
    End Function
    '========================================================================================
    '========================================================================================
    Private Sub _LoadSettingsDefault()
        ' An empty name makes _MakeXMLFilespec derive the file name from the assembly name plus
        ' ".exe.xml".
        XMLFileName = _MakeXMLFilespec("")
        _LoadXMLFile()
    End Sub
    Private Sub _LoadSettingsAppName(ByVal AppName As String)
        ' For example, "MyApp" becomes "MyApp.xml" next to the assembly location.
        XMLFileName = _MakeXMLFilespec(AppName & ".xml")
        _LoadXMLFile()
    End Sub
    Private Sub _LoadSettingsFilename(ByVal SettingsFile As String)
        ' Only a backslash after the first character marks a full path, so "C:\cfg\a.xml" is used
        ' as given while "a.xml" or "\a.xml" is resolved by _MakeXMLFilespec.
        If SettingsFile.IndexOf("\") > 0 Then
            XMLFileName = SettingsFile
        Else
            XMLFileName = _MakeXMLFilespec(SettingsFile)
        End If
        _LoadXMLFile()
    End Sub
    '========================================================================================
    Protected Overridable Sub _LoadXMLFile()
        Try
            If mbUseIsoStorage Then
                ' currently the IsoStorage code closes after each LoadSettings & SaveSettings
                If mSettingsStream Is Nothing Then
                    ' Each earlier load or save clears the stream, so this normally opens a fresh
                    ' one.
                    mSettingsStream = _OpenSettingsStream(XMLFileName)
                End If
                mXmlDocument = New XmlDocument
                ' Without a resolver, external resources such as DTDs are not fetched during
                ' loading.
                mXmlDocument.XmlResolver = Nothing
                Try
                    mXmlDocument.Load(mSettingsStream)
                Finally
                    ' The stream is closed and cleared after every load, failed or not, so the next
                    ' load or save opens a fresh one.
                    If Not mSettingsStream Is Nothing Then mSettingsStream.Close()
                    mSettingsStream = Nothing
                End Try
            Else
                Dim streader As XmlTextReader
                streader = New XmlTextReader(XMLFileName)
                streader.XmlResolver = Nothing
                mXmlDocument = New XmlDocument
                Try
                    ' If the load fails after the new XmlDocument is assigned, an empty document
                    ' remains, which _SaveSetting detects by its missing DocumentElement.
                    mXmlDocument.Load(streader)
                Finally
                    streader.Close()
                End Try
                streader = Nothing
            End If
        Catch ex As Exception
            Debug.WriteLine("_LoadXMLFile Error: " & ex.ToString)
        End Try
    End Sub
    '========================================================================================
    Protected Overridable Function _MakeXMLFilespec(ByVal FileName As String) As String
        ' If no file name was passed in as an argument then use the AssemblyInfo object
        ' to get the file name
        Dim info As AssemblyInfo.Reader = New AssemblyInfo.Reader
        Dim s As String = info.Location
        Dim retval As String
        ' An empty Location or an explicit request selects isolated storage without checking the
        ' file system.
        If (s.Length = 0) Or mbInitUseIsoStorage = True Then
            mbUseIsoStorage = True
        Else
            s += "\"
            If FileName.Trim.Length = 0 Then
                ' For example, a Location of "C:\Apps" and a Name of "Tool" give
                ' "C:\Apps\Tool.exe.xml".
                retval = s + info.Name & ".exe.xml"
            Else
                retval = s & FileName
            End If
            ' A write-permission demand that fails switches to isolated storage instead of the
            ' assembly folder.
            mbUseIsoStorage = Not HasWritePermissions(retval)

        End If
        If mbUseIsoStorage Then
            If FileName.Trim.Length = 0 Then
                ' In isolated storage mode the computed file path is discarded and the name is
                ' rebuilt with a leading "\\" prefix.
                retval = "\\" + info.Name & ".exe.xml"
            Else
                retval = "\\" & FileName
            End If
        End If
        Return (retval)
    End Function
    '========================================================================================
    '========================================================================================
    Private Sub _SaveSetting(ByVal SectionName As String, ByVal KeyName As String, ByVal Setting As String)
        Dim bNewDocument As Boolean = False
        If mXmlDocument Is Nothing Then
            bNewDocument = True
            mXmlDocument = New XmlDocument
        Else
            ' Covers a document left empty by a failed load, which still needs a root before
            ' sections can be added.
            If mXmlDocument.DocumentElement Is Nothing Then
                bNewDocument = True
            End If
        End If
        If bNewDocument Then
            Try
                ' Creates the ApplicationSettings root that every new section is appended to.
                mXmlDocument.LoadXml("<ApplicationSettings>" & vbCrLf & "</ApplicationSettings>" & vbCrLf)
            Catch ex As Exception
                Debug.WriteLine("_SaveSetting - Error creating Document: " & ex.ToString)
            End Try
        End If
        'does this section exist?
        Dim SectionNode As XmlNode
        SectionNode = mXmlDocument.SelectSingleNode("//Section[@Name='" & SectionName & "']")
        If SectionNode Is Nothing Then
            Try
                ' New sections always go directly under the root element, matching what DeleteKey
                ' removes.
                SectionNode = mXmlDocument.CreateNode(Xml.XmlNodeType.Element, "Section", "")
                Dim attr As XmlAttribute
                attr = mXmlDocument.CreateAttribute("Name")
                attr.Value = SectionName
                SectionNode.Attributes.SetNamedItem(attr)
                With mXmlDocument.DocumentElement
                    .AppendChild(SectionNode)
                End With
            Catch ex As Exception
                Debug.WriteLine("_SaveSetting - Error creating Section: " & ex.ToString)
            End Try
        End If
        Dim KeyNode As XmlNode
        Dim attr3 As XmlAttribute
        ' Reuses an existing key anywhere under the section, so saving twice updates rather than
        ' duplicates it.
        KeyNode = SectionNode.SelectSingleNode("descendant::Key[@Name='" & KeyName & "']")
        If KeyNode Is Nothing Then
            Try
                KeyNode = mXmlDocument.CreateNode(Xml.XmlNodeType.Element, "Key", "")
                attr3 = mXmlDocument.CreateAttribute("Name")
                attr3.Value = KeyName
                KeyNode.Attributes.SetNamedItem(attr3)
                attr3 = mXmlDocument.CreateAttribute("Value")
                attr3.Value = Setting
                KeyNode.Attributes.SetNamedItem(attr3)
                SectionNode.AppendChild(KeyNode)
            Catch ex As Exception
                Debug.WriteLine("_SaveSetting - Error creating Key: " & ex.ToString)
            End Try
        Else
            ' An existing key is updated in place and keeps its position in the document.
            KeyNode.Attributes("Value").Value = Setting
        End If
        ' Set even when the new value equals the old one, so the next SaveSettingsFile always
        ' writes.
        mIsDirty = True
        KeyNode = Nothing
        SectionNode = Nothing
    End Sub
    '========================================================================================
    Protected Overridable Sub _SaveXMLFile()
        Try
            If Not mXmlDocument Is Nothing Then
                If mbUseIsoStorage Then
                    If mSettingsStream Is Nothing Then
                        ' FileMode.Create truncates any existing isolated file, so the whole
                        ' document is rewritten on each save.
                        mSettingsStream = _CreateSettingsStream(XMLFileName)
                    End If
                    Try
                        mXmlDocument.Save(mSettingsStream)
                    Finally
                        ' Cleared even when the write fails, so the next save creates the file afresh.
                        If Not mSettingsStream Is Nothing Then mSettingsStream.Close()
                        mSettingsStream = Nothing
                    End Try
                    ' Reached only when Save did not throw, so a failed write keeps the flag set
                    ' for a retry.
                    mIsDirty = False
                Else
                    ' In file mode the document is written straight to the path chosen at load
                    ' time.
                    mXmlDocument.Save(XMLFileName)
                    mIsDirty = False
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("_SaveXMLFile - Error Saving File: " & ex.ToString)
        End Try
    End Sub
    '========================================================================================
    '========================================================================================
    Private Function _CreateSettingsStream(ByVal FileName As String) As IsolatedStorageFileStream
        Try
            ' The store is scoped to the current user and the calling assembly; on failure the
            ' function logs and returns Nothing.
            Dim store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly()
            Return (New IsolatedStorageFileStream(FileName, FileMode.Create, store))
        Catch ex As Exception
            Debug.WriteLine("_CreateSettingsStream - Error creating IsolatedStorageFileStream: " & ex.ToString)
        End Try
    End Function
    Private Function _OpenSettingsStream(ByVal FileName As String) As IsolatedStorageFileStream
        Try
            Dim store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly()
            ' FileMode.Open requires an existing file, so on first run this logs, returns Nothing,
            ' and the following Load fails inside _LoadXMLFile's handler.
            Return (New IsolatedStorageFileStream(FileName, FileMode.Open, store))
        Catch ex As Exception
            Debug.WriteLine("_OpenSettingsStream - Error creating IsolatedStorageFileStream: " & ex.ToString)
        End Try
    End Function
    '========================================================================================
    '========================================================================================
    Private Function CheckPermission(ByVal RequestedPermission As IPermission) As Boolean
        Try
            ' Only a SecurityException becomes False; any other exception from Demand reaches the
            ' caller.
            RequestedPermission.Demand()
        Catch SecurityEx As SecurityException
            ' SecurityException: Request for the permission failed.
            Return False
        End Try
        ' No SecurityException: Permission was granted.
        Return True
    End Function
    Private Function HasWritePermissions(ByVal FileName As String) As Boolean
        ' The demand covers write access to this single path only.
        Dim FileIOPerm As New FileIOPermission(FileIOPermissionAccess.Write, FileName)
        HasWritePermissions = CheckPermission(FileIOPerm)
    End Function
End Class
