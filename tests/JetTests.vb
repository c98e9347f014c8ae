Imports Mono.Data.Sqlite

''' <summary>
''' MappingEx1 and WebServiceMapping through their Main, on the Jet stand-in's SQLite files, made
''' from the seed SQL in stubs/jet where the programs' fixed paths find them (MONO_IOMAP=all).
''' </summary>
Public Class JetTests
    Private Const ksMapping As String = "C:/Norlator/Mapping/mapping.mdb"
    ''' <summary>
    ''' Ends in a slash because file names are appended to it directly.
    ''' </summary>
    Private Const ksWs As String = "E:/Norlator/VSM/Mapping/"

    ''' <summary>
    ''' Deleting the file first means each test starts from the seed alone. The connection is
    ''' returned open, so a caller can change rows before the program runs or query them afterwards;
    ''' callers must close it.
    ''' </summary>
    Private Shared Function Seeded(ByVal database As String, ByVal seed As String) As SqliteConnection
        Directory.CreateDirectory(Path.GetDirectoryName(database))
        File.Delete(database)
        Dim cn As New SqliteConnection("Data Source=" & database)
        cn.Open()
        ' The whole seed script goes through one command.
        Execute(cn, File.ReadAllText("../../../../stubs/jet/" & seed))
        Return cn
    End Function

    Private Shared Function Execute(ByVal cn As SqliteConnection, ByVal sql As String) As Object
        Using cmd As New SqliteCommand(sql, cn)
            ' ExecuteScalar gives the first column of the first row, or Nothing for statements
            ' such as DELETE that return no rows.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' Captures everything main writes to the console. Finally puts the previous writer back even
    ''' if main throws, so later tests print normally. Trim drops the newline that WriteLine adds.
    ''' </summary>
    Private Shared Function Printed(ByVal main As Action) As String
        Dim out As New StringWriter
        Dim was As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            main()
        Finally
            Console.SetOut(was)
        End Try
        Return out.ToString().Trim()
    End Function

    <Fact> Public Sub MappingEx1PrintsTheFirstAuthorThroughTheMappedNames()
        Seeded(ksMapping, "mapping.sql").Close()
        Assert.Equal("Alessandro Manzoni", Printed(AddressOf MappingEx1.MappingEx1.Main))
    End Sub

    <Fact> Public Sub MappingEx1PrintsTheErrorWhenThereIsNoAuthor()
        Using cn As SqliteConnection = Seeded(ksMapping, "mapping.sql")
            Execute(cn, "DELETE FROM T_AUTORI")
        End Using
        ' With T_AUTORI empty, the program prints the exception message instead of a name.
        Assert.Equal("There is no row at position 0.", Printed(AddressOf MappingEx1.MappingEx1.Main))
    End Sub

    ''' <summary>
    ''' Writes the schema and data files the program reads. When withQuantity is False, QTY is
    ''' dropped after the rows are added, so both files lack the column that the QUANTITY mapping
    ''' needs.
    ''' </summary>
    Private Shared Sub WriteProducts(ByVal withQuantity As Boolean)
        Dim ds As New DataSet("Products")
        Dim t As DataTable = ds.Tables.Add("PRODUCT")
        t.Columns.Add("ID", GetType(Integer))
        t.Columns.Add("NAME")
        t.Columns.Add("DESC")
        t.Columns.Add("PRICE", GetType(Decimal))
        t.Columns.Add("QTY", GetType(Integer))
        t.Rows.Add(1, "Chai", "10 boxes", 18.5D, 39)
        t.Rows.Add(2, "Chang", "24 bottles", 19D, 17)
        If Not withQuantity Then t.Columns.Remove("QTY")
        Directory.CreateDirectory(ksWs)
        ds.WriteXmlSchema(ksWs & "wsSchema.xml")
        ds.WriteXml(ksWs & "wsOutput.xml")
    End Sub

    <Fact> Public Sub WebServiceMappingInsertsTheProductsThroughTheMappings()
        WriteProducts(True)
        Using cn As SqliteConnection = Seeded(ksWs & "ws.mdb", "ws.sql")
            Assert.Equal("", Printed(AddressOf WebServiceMapping.WebServiceMapping.Main))
            ' || is SQLite concatenation. The price 19D reads back as 19.0, and the whole row
            ' shows that each mapped column landed in its renamed target.
            Assert.Equal("2|Chang|24 bottles|19.0|17", Execute(cn, "SELECT ID_PRODUCT || '|' || NAME || '|' || DESCRIPTION || '|' || PRICE || '|' || QUANTITY FROM T_PRODUCTS WHERE ID_PRODUCT = 2"))
            Assert.Equal(18.5, Execute(cn, "SELECT PRICE FROM T_PRODUCTS WHERE ID_PRODUCT = 1"))
        End Using
    End Sub

    <Fact> Public Sub WebServiceMappingInsertsNothingWhenAMappedColumnIsMissing()
        WriteProducts(False)
        Using cn As SqliteConnection = Seeded(ksWs & "ws.mdb", "ws.sql")
            Assert.Equal("Missing the DataColumn 'QTY' in the DataTable 'PRODUCT' for the SourceColumn 'QUANTITY'.", Printed(AddressOf WebServiceMapping.WebServiceMapping.Main))
            ' SQLite returns COUNT(*) as a 64-bit integer, hence 0L. No rows at all means the
            ' valid first product was not inserted either.
            Assert.Equal(0L, Execute(cn, "SELECT COUNT(*) FROM T_PRODUCTS"))
        End Using
    End Sub
End Class
