Imports System.IO
Imports System.Xml
Imports System.Xml.Xsl

Namespace ConvertDStoRS

    ''' <summary>
    ''' Turns a DataSet into an ADO persisted-recordset XML file by applying an XSL file to the
    ''' DataSet's XML (data and schema).
    ''' </summary>
    Public Class ConvertToRs

        ''' <summary>
        ''' Writes the recordset file at OutputPath. DBName goes into the recordset's schema as the
        ''' columns' base catalog. Returns 1 when the file is written; errors are thrown to the caller.
        ''' </summary>
        Public Function GetADORS(ByVal ds As DataSet, ByVal DBName As String, ByVal XslPath As String, ByVal OutputPath As String) As Int64
            Dim swData As New StringWriter
            ds.WriteXml(swData, XmlWriteMode.WriteSchema)

            ' The files are opened as streams, so the paths are not read as URIs.
            Dim xslt As New XslCompiledTransform
            Using xslStream As New FileStream(XslPath, FileMode.Open, FileAccess.Read)
                xslt.Load(XmlReader.Create(xslStream))
            End Using

            Dim args As New XsltArgumentList
            args.AddParam("catalog", "", DBName)

            Using outStream As New FileStream(OutputPath, FileMode.Create)
                xslt.Transform(XmlReader.Create(New StringReader(swData.ToString())), args, outStream)
            End Using
            Return 1
        End Function

    End Class

End Namespace
