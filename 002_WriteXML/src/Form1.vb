' A Windows form that moves author rows between a SQL Server database, XML files and a grid. Two
' buttons query the Authors table and save it to disk: one writes plain DataSet XML without a
' schema under the table name "Auth", the other passes the data through ConvertDStoRS.ConvertToRs
' with an XSL file under the name "Authors". Three read buttons each load one file into a new
' DataSet and bind DataGrid1 to a fixed table name. Each read therefore works only if its file
' holds that table. File paths come from text boxes that are filled on load.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports ADODB

Public Class Form1

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' These are only defaults; each button reads its path from the text box when clicked, so edits
    ''' take effect.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtXMLReadPath.Text = "C:\XML\myVB6Schema.xml"
        txtXMLDSWritePath.Text = "C:\XML\myDataSetDotNetSchema.xml"
        txtXMLRSWritePath.Text = "C:\XML\myRecordSetDotNetSchema.xml"
    End Sub

    Private Sub btnRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadADORS.Click
        Dim ds As System.Data.DataSet

        Dim fStream As System.IO.FileStream = Nothing

        ds = New DataSet()


        Try
            ' FileMode.Open throws if the file is missing; the Catch shows the error, and Finally
            ' closes the stream only if it was opened.
            fStream = New System.IO.FileStream(txtXMLReadPath.Text, System.IO.FileMode.Open)
            ds.ReadXml(fStream)
            DataGrid1.DataSource = ds
            ' The XML must contain a table named "Auth" for this binding to show rows.
            DataGrid1.DataMember = "Auth"
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Oops!")
        Finally
            If Not fStream Is Nothing Then fStream.Close()
        End Try

    End Sub

    Private Sub btnWriteDS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteDS.Click
        Dim cn As New SqlConnection("Data Source=(local);Initial Catalog=pubs;Trusted_Connection=Yes;")

        Dim da As New SqlDataAdapter("Select * From Authors", cn)
        Dim ds As New DataSet

        Try
            ' Fill opens and closes the connection itself, so cn needs no explicit Open or Close.
            ' The table name "Auth" is what btnReadDS_Click binds to.
            da.Fill(ds, "Auth")

            ' IgnoreSchema writes only the data, so reading the file back infers the schema from
            ' the elements.
            ds.WriteXml(txtXMLDSWritePath.Text, XmlWriteMode.IgnoreSchema)

            MessageBox.Show("Saved")

        Catch sqlEx As SqlException
            MessageBox.Show(sqlEx.Message)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub btnWriteRS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWriteRS.Click
        Dim cn As New SqlConnection("Data Source=(local);Initial Catalog=pubs;Trusted_Connection=Yes;")

        Dim da As New SqlDataAdapter("Select * from Authors", cn)
        Dim ds As New DataSet

        Try
            da.Fill(ds, "Authors")
            ' FillSchema runs after Fill and adds primary key and column details from the database
            ' to the already-filled table before conversion.
            da.FillSchema(ds.Tables("Authors"), SchemaType.Mapped)

            Dim objDStoRS As New ConvertDStoRS.ConvertToRs

            ' Only a return value of 1 counts as success; any other value shows no message.
            Dim x As Int64 = objDStoRS.GetADORS(ds, "pubs", "c:\xml\ConvertDStoRS.xsl", txtXMLRSWritePath.Text)

            If x = 1 Then MessageBox.Show("Saved")

        Catch sqlEx As SqlException
            MessageBox.Show(sqlEx.Message)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

    Private Sub btnReadDS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadDS.Click
        Dim ds As System.Data.DataSet

        Dim fStream As System.IO.FileStream = Nothing

        ds = New DataSet()

        Try
            fStream = New System.IO.FileStream(txtXMLDSWritePath.Text, System.IO.FileMode.Open)
            ds.ReadXml(fStream)
            DataGrid1.DataSource = ds
            DataGrid1.DataMember = "Auth"
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            If Not fStream Is Nothing Then fStream.Close()
        End Try

    End Sub

    Private Sub btnReadRS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReadRS.Click
        Dim ds As System.Data.DataSet

        Dim fStream As System.IO.FileStream = Nothing

        ds = New DataSet()

        Try
            fStream = New System.IO.FileStream(txtXMLRSWritePath.Text, System.IO.FileMode.Open)
            ds.ReadXml(fStream)
            DataGrid1.DataSource = ds
            ' This expects a table named "Authors", the name btnWriteRS_Click used when it filled
            ' the data before conversion.
            DataGrid1.DataMember = "Authors"
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        Finally
            If Not fStream Is Nothing Then fStream.Close()
        End Try

    End Sub

    Private Sub btnClearGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearGrid.Click
        ' This only unbinds the grid; no file or database data is changed.
        DataGrid1.DataSource = Nothing
    End Sub
End Class
