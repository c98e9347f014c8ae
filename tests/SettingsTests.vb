Imports Settings

Public Class SettingsTests
    ' A path with a backslash past its first character is used as given (MONO_IOMAP=all reads it
    ' as a folder).
    Private Const ksFile As String = "settings\app.xml"

    ''' <summary>
    ''' Each test starts without settings/app.xml, so nothing saved by an earlier test is read back.
    ''' The folder is made before AppSettings is built on the backslash path.
    ''' </summary>
    Private Function Fresh() As AppSettings
        If File.Exists("settings/app.xml") Then File.Delete("settings/app.xml")
        Directory.CreateDirectory("settings")
        Return New AppSettings("App", ksFile)
    End Function

    <Fact> Public Sub TypedValuesRoundTripThroughTheNamedFile()
        Dim s As AppSettings = Fresh()
        s.SaveSettingStr("Main", "Title", "Hello")
        s.SaveSettingInt("Main", "Left", 42)
        s.SaveSettingBool("Other", "Show", False)
        ' Nothing reaches the file until SaveSettingsFile. The second instance can only see what
        ' was written there.
        s.SaveSettingsFile()

        Dim again As New AppSettings("App", ksFile)
        Assert.Equal("Hello", again.GetSettingStr("Main", "Title", "x"))
        Assert.Equal(42, again.GetSettingInt("Main", "Left", -1))
        Assert.False(again.GetSettingBool("Other", "Show", True))
        ' A missing key, a missing section and a missing boolean each fall back to the default
        ' passed in.
        Assert.Equal("x", again.GetSettingStr("Main", "Missing", "x"))
        Assert.Equal(-1, again.GetSettingInt("Nowhere", "Left", -1))
        Assert.True(again.GetSettingBool("Main", "Missing", True))
    End Sub

    <Fact> Public Sub TextThatIsNoNumberOrBooleanReadsAsZeroOrFalse()
        Dim s As AppSettings = Fresh()
        s.SaveSettingStr("S", "Int", "abc")
        s.SaveSettingStr("S", "Bool", "maybe")
        s.SaveSettingStr("S", "Five", "5")
        ' SaveSettingBool is given strings here. "maybe" is not stored at all, so the later read
        ' gets the default "none", while "1" is stored as the text "1".
        s.SaveSettingBool("S", "Rejected", "maybe")
        s.SaveSettingBool("S", "One", "1")
        ' Text that fails to parse does not give the default: "abc" reads as 0 rather than 7,
        ' "maybe" as False, and "5" as True.
        Assert.Equal(0, s.GetSettingInt("S", "Int", 7))
        Assert.False(s.GetSettingBool("S", "Bool", True))
        Assert.True(s.GetSettingBool("S", "Five", False))
        Assert.Equal("none", s.GetSettingStr("S", "Rejected", "none"))
        Assert.Equal("1", s.GetSettingStr("S", "One", ""))
    End Sub

    <Fact> Public Sub SectionsKeysAndDeletes()
        Dim s As AppSettings = Fresh()
        ' A section that was never saved gives Nothing, not an empty array.
        Assert.Null(s.GetSettingAll("A"))
        s.SaveSettingStr("A", "k1", "v1")
        s.SaveSettingStr("A", "k2", "v2")
        s.SaveSettingStr("B", "k", "v")
        Assert.Equal(New String() {"A", "B"}, s.GetSectionNames())
        ' GetSettingAll gives one row per key, with column 0 the key and column 1 the value. Here
        ' row 1 is the second key saved, k2.
        Dim all As String(,) = s.GetSettingAll("A")
        Assert.Equal(2, all.GetLength(0))
        Assert.Equal("k2", all(1, 0))
        Assert.Equal("v2", all(1, 1))

        s.DeleteKey("A", "k1")
        Assert.Equal("gone", s.GetSettingStr("A", "k1", "gone"))
        Assert.Equal("v2", s.GetSettingStr("A", "k2", ""))
        ' An empty key name removes the whole section B, not just one key.
        s.DeleteKey("B", "")
        Assert.Equal(New String() {"A"}, s.GetSectionNames())
    End Sub

    <Fact> Public Sub TheFileIsWrittenOnlyWhenSomethingChanged()
        Dim s As AppSettings = Fresh()
        ' Deleting a key that was never there counts as no change, so the save below writes no
        ' file.
        s.DeleteKey("A", "nothing")
        s.SaveSettingsFile()
        Assert.False(File.Exists("settings/app.xml"))

        s.SaveSettingStr("A", "k", "v")
        s.SaveSettingsFile()
        Assert.True(File.Exists("settings/app.xml"))
        ' The file is overwritten from outside. No setting has changed since the last save, so
        ' SaveSettingsFile leaves the file as it is.
        File.WriteAllText("settings/app.xml", "<ApplicationSettings />")
        s.SaveSettingsFile()
        Assert.Equal("<ApplicationSettings />", File.ReadAllText("settings/app.xml"))
    End Sub

    ''' <summary>
    ''' Settings in isolated storage, under the name that AppSettings makes less its leading "\\",
    ''' which MONO_IOMAP=all would turn into a rooted path that isolated storage refuses.
    ''' </summary>
    Private Class IsoSettings
        Inherits AppSettings

        Public Sub New(ByVal name As String)
            MyBase.New(True, "App", name)
        End Sub

        ''' <summary>
        ''' TrimStart removes every leading backslash; for example, "\\x.xml" becomes "x.xml".
        ''' </summary>
        Protected Overrides Function _MakeXMLFilespec(ByVal FileName As String) As String
            Return MyBase._MakeXMLFilespec(FileName).TrimStart("\"c)
        End Function
    End Class

    Private Shared Sub RewriteAnUnreadableIsolatedFile()
        ' A GUID-based name keeps this test's isolated file apart from any other.
        Dim name As String = Guid.NewGuid().ToString("N") & ".xml"
        Dim first As New IsoSettings(name)
        first.SaveSettingStr("A", "k", "old")
        first.SaveSettingsFile()
        ' The file is found by searching below ApplicationData's .isolated-storage folder, and
        ' Single fails unless exactly one file has the name.
        Dim stored As String = Directory.GetFiles(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".isolated-storage"), name, SearchOption.AllDirectories).Single()
        ' Truncated XML, so the next instance fails to load it.
        File.WriteAllText(stored, "<ApplicationSettings><Section Name=""A"">")

        Dim s As New IsoSettings(name)
        s.SaveSettingStr("A", "k", "new")
        s.SaveSettingsFile()
        ' A third instance reads the file back, and "new" shows the broken file was replaced. The
        ' value returns to the test through the domain's data.
        AppDomain.CurrentDomain.SetData("read", New IsoSettings(name).GetSettingStr("A", "k", "none"))
        ' The isolated file is removed so it does not stay in the user's folder after the run.
        File.Delete(stored)
    End Sub

    ''' <summary>In WinFormsUtilityTemplate, the program whose details AppSettings reads as it makes the file's name.</summary>
    <Fact> Public Sub AnIsolatedStorageFileThatFailsToLoadIsWrittenAfresh()
        Assert.Equal("new", RunProgram("WinFormsUtilityTemplate.exe", AddressOf RewriteAnUnreadableIsolatedFile).GetData("read"))
    End Sub
End Class
