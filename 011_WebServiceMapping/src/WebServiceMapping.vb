Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.Common
Imports System.Xml
Imports System.Data.OleDb

Module WebServiceMapping
    '  Main Procedure
    Sub Main()
        ' Connect the database

        Dim odaproducts As New OleDbDataAdapter("SELECT ID_PRODUCT, NAME, DESCRIPTION, PRICE, QUANTITY FROM T_PRODUCTS", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=E:\Norlator\VSM\Mapping\ws.mdb")

        ' The builder derives the insert command Update needs from the SELECT above.
        Dim cmdBuilder As OleDbCommandBuilder = New OleDbCommandBuilder(odaproducts)

        ' Set a missing Schema Action and Mapping Action flags

        odaproducts.MissingMappingAction = MissingMappingAction.Error
        ' Any unmapped table or column now makes Update throw instead of being passed through.
        odaproducts.MissingSchemaAction = MissingSchemaAction.Error

        ' Add Column Mapping

        With odaproducts.TableMappings.Add("T_PRODUCTS", "PRODUCT").ColumnMappings
            .AddRange(New DataColumnMapping() {New DataColumnMapping("ID_PRODUCT", "ID"), New DataColumnMapping("NAME", "NAME"), New DataColumnMapping("DESCRIPTION", "DESC"), New DataColumnMapping("PRICE", "PRICE"), New DataColumnMapping("QUANTITY", "QTY")})

        End With
        ' ReadXml marks rows Added, so Update inserts them; "T_PRODUCTS" resolves through the
        ' mapping to the PRODUCT table.
        Try
            ' Declare new dataset
            Dim dsProducts As New DataSet()
            '  Read schema from XML 
            dsProducts.ReadXmlSchema("E:\Norlator\VSM\Mapping\wsSchema.xml")
            ' Read data from XML 
            dsProducts.ReadXml("E:\Norlator\VSM\Mapping\wsOutput.xml")
            '  Update database table
            odaproducts.Update(dsProducts, "T_PRODUCTS")
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try

    End Sub
End Module
