' Reads author rows from a database through an OLE DB data adapter and renames the table and
' columns as they go into a DataSet. The table mapping to T_AUTHORS and its three column mappings
' are set up before Fill, so the DataSet only holds the mapped names. The first row's names are
' printed, or any exception's message.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common

Module MappingEx1
    Sub Main()
        Try
            Dim CustDataAdapter As OleDbDataAdapter
            Dim SrcTableName As String
            CustDataAdapter = New OleDbDataAdapter _
               ("SELECT ID_AUTORE, Nome, Cognome FROM " & _
                "T_AUTORI", _
                "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                "Data Source=" & _
                "C:\Norlator\Mapping\mapping.mdb")
            ' Mapping delle tabelle sorgente e destinazione.
            Dim TableMapping As DataTableMapping
            SrcTableName = "T_AUTORI"
            ' Add returns the new table mapping, and the column mappings below are attached to it.
            TableMapping = CustDataAdapter.TableMappings.Add(SrcTableName, "T_AUTHORS")
            ' Qui si definiscono le mappature delle colonne.

            Dim ID_AUTHOR As DataColumnMapping
            ID_AUTHOR = New DataColumnMapping("ID_AUTORE","ID_AUTHOR")
            Dim FirstName As DataColumnMapping
            FirstName = New DataColumnMapping("Nome","FirstName")
            Dim LastName As DataColumnMapping
            LastName = New DataColumnMapping("Cognome","LastName")
            'Aggiunge i mapping delle colonne.
            TableMapping.ColumnMappings.Add(ID_AUTHOR)
            TableMapping.ColumnMappings.Add(FirstName)
            TableMapping.ColumnMappings.Add(LastName)
            ' Crea il DataSet.
            Dim Authors = New DataSet("AUTHORS")
            ' Fill is given the source table name, which the table mapping turns into T_AUTHORS.
            CustDataAdapter.Fill(Authors, "T_AUTORI")
            ' Mostra i dati nelle colonne FirstName e LastName della riga con indice 0.
            Dim NameString As String
            Dim SecondNameString As String
            ' If the query returns no rows, Rows(0) throws and the catch prints the message.
            NameString = CStr(Authors.Tables("T_AUTHORS").Rows(0)("FirstName"))
            SecondNameString = CStr(Authors.Tables("T_AUTHORS").Rows(0)("LastName"))
            Console.WriteLine("{0} {1}", NameString, SecondNameString)
        Catch e As Exception
            Console.WriteLine(e.Message)
        End Try
    End Sub
End Module
