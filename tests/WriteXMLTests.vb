Imports WriteXML

Public Class WriteXMLTests
    ''' <summary>
    ''' Two authors, with au_id as an 11-character primary key, so a recordset written from them
    ''' carries key and length attributes.
    ''' </summary>
    Private Function Authors() As DataSet
        Dim ds As New DataSet
        Dim t As DataTable = ds.Tables.Add("Authors")
        t.Columns.Add("au_id", GetType(String)).MaxLength = 11
        t.Columns.Add("au_lname", GetType(String))
        t.Columns.Add("contract", GetType(Boolean))
        t.PrimaryKey = New DataColumn() {t.Columns("au_id")}
        t.Rows.Add("172-32-1176", "White", True)
        t.Rows.Add("213-46-8915", "Green", False)
        Return ds
    End Function

    ''' <summary>
    ''' Shown first because PerformClick does nothing on a button that cannot be selected, which
    ''' includes one on a form never shown. Each test closes the form at the end.
    ''' </summary>
    Private Function Shown() As Form1
        Dim form As New Form1
        form.Show()
        Return form
    End Function

    <Fact> Public Sub ConvertedRecordsetReadsBackAsAuthorsThroughReadNetRS()
        Dim converter As New ConvertDStoRS.ConvertToRs
        Assert.Equal(1L, converter.GetADORS(Authors(), "pubs", "c:\xml\ConvertDStoRS.xsl", "converted.xml"))

        Dim text As String = File.ReadAllText("converted.xml")
        ' These attributes come from the catalog name passed in, the primary key, and au_id's
        ' MaxLength.
        Assert.Contains("rs:basecatalog=""pubs""", text)
        Assert.Contains("rs:keycolumn=""true""", text)
        Assert.Contains("dt:maxLength=""11""", text)

        Dim form As Form1 = Shown()
        form.txtXMLRSWritePath.Text = "converted.xml"
        form.btnReadRS.PerformClick()
        Assert.Equal("Authors", form.DataGrid1.DataMember)
        Dim table As DataTable = CType(form.DataGrid1.DataSource, DataSet).Tables("Authors")
        Assert.Equal(2, table.Rows.Count)
        Assert.Equal("Green", table.Rows(1)("au_lname"))
        ' contract comes back as the string "true", so the recordset column is read as text, not
        ' Boolean.
        Assert.Equal("true", table.Rows(0)("contract"))
        form.Close()
    End Sub

    ' Write .NET DS and Write .NET RS read pubs.Authors from the SQL Server stand-in (stubs/sqlserver),
    ' seeded with five authors, the first 172-32-1176 Johnson White.
    <Fact> Public Sub WriteNetDSWritesTheAuthorsAsDataOnly()
        Dim form As Form1 = Shown()
        form.txtXMLDSWritePath.Text = "pubs-ds.xml"
        ' MessageFrom closes the "Saved" box the button shows and returns its text; without it the
        ' box would block the test.
        Assert.Equal("Saved", MessageFrom(AddressOf form.btnWriteDS.PerformClick))
        ' Data only: the file has no inline schema.
        Assert.DoesNotContain("schema", File.ReadAllText("pubs-ds.xml"))

        form.btnReadDS.PerformClick()
        Dim auth As DataTable = CType(form.DataGrid1.DataSource, DataSet).Tables("Auth")
        Assert.Equal(5, auth.Rows.Count)
        Assert.Equal("172-32-1176|White|Johnson|true", String.Join("|", auth.Rows(0)("au_id"), auth.Rows(0)("au_lname"), auth.Rows(0)("au_fname"), auth.Rows(0)("contract")))
        form.Close()
    End Sub

    <Fact> Public Sub WriteNetRSWritesTheAuthorsAsARecordsetOfPubs()
        Dim form As Form1 = Shown()
        form.txtXMLRSWritePath.Text = "pubs-rs.xml"
        Assert.Equal("Saved", MessageFrom(AddressOf form.btnWriteRS.PerformClick))
        Dim text As String = File.ReadAllText("pubs-rs.xml")
        Assert.Contains("<s:AttributeType name=""au_id"" rs:number=""1"" rs:basecatalog=""pubs"" rs:basetable=""Authors"" rs:basecolumn=""au_id"" rs:keycolumn=""true"">", text)
        Assert.Contains("dt:type=""boolean"" rs:maybenull=""false""", text)

        form.btnReadRS.PerformClick()
        Assert.Equal(5, CType(form.DataGrid1.DataSource, DataSet).Tables("Authors").Rows.Count)
        form.Close()
    End Sub

    <Fact> Public Sub ReadNetDSReadsTheDataFileAndClearGridEmptiesTheGrid()
        Dim ds As DataSet = Authors()
        ' Renamed to Auth, the table name that Read .NET DS looks for, and written without a
        ' schema.
        ds.Tables(0).TableName = "Auth"
        ds.WriteXml("ds.xml", XmlWriteMode.IgnoreSchema)

        Dim form As Form1 = Shown()
        ' The default path is checked before the test replaces it.
        Assert.Equal("C:\XML\myDataSetDotNetSchema.xml", form.txtXMLDSWritePath.Text)
        form.txtXMLDSWritePath.Text = "ds.xml"
        form.btnReadDS.PerformClick()
        Assert.Equal(2, CType(form.DataGrid1.DataSource, DataSet).Tables("Auth").Rows.Count)

        form.btnClearGrid.PerformClick()
        Assert.Null(form.DataGrid1.DataSource)
        form.Close()
    End Sub

    <Fact> Public Sub ReadAdoRSReadsTheRecordsetFile()
        ' Each Auth element becomes a row whose columns are its attributes, so row 1 is Green.
        File.WriteAllText("ado.xml", "<xml><Auth au_id='1' au_lname='White'/><Auth au_id='2' au_lname='Green'/></xml>")
        Dim form As Form1 = Shown()
        form.txtXMLReadPath.Text = "ado.xml"
        form.btnReadADORS.PerformClick()
        Assert.Equal("Auth", form.DataGrid1.DataMember)
        Assert.Equal("Green", CType(form.DataGrid1.DataSource, DataSet).Tables("Auth").Rows(1)("au_lname"))
        form.Close()
    End Sub

    <Fact> Public Sub ReadButtonsShowTheErrorOfAMissingFile()
        Dim form As Form1 = Shown()
        form.txtXMLReadPath.Text = "missing.xml"
        form.txtXMLDSWritePath.Text = "missing.xml"
        form.txtXMLRSWritePath.Text = "missing.xml"
        ' Each read button shows a missing file as a message box naming FileNotFoundException, and
        ' PerformClick returns instead of throwing.
        For Each read As Button In {form.btnReadADORS, form.btnReadDS, form.btnReadRS}
            Assert.Contains("FileNotFoundException", MessageFrom(AddressOf read.PerformClick))
        Next
        form.Close()
    End Sub
End Class
