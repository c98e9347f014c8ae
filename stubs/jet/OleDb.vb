' Stand-in for the Jet OLE DB provider, compiled into MappingEx1 and WebServiceMapping only where the
' OS is not Windows: Mono's System.Data.OleDb throws "OleDb is not implemented.", and no OLE DB
' provider can be had there. These two classes, declared in the program, are taken before the
' referenced System.Data ones of the same name, and hand the SQL to SQLite (Mono.Data.Sqlite): the
' .mdb named by Data Source is a SQLite file of that name (made by seed.sh), its backslashes read as
' folders.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Friend Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Event RowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            MyBase.New()
            SelectCommand = New SqliteCommand(selectCommandText, New SqliteConnection(SqliteConnectionString(selectConnectionString)))
        End Sub

        ''' <summary>The SQLite file named by the OLE DB string's Data Source; it must exist, as for Jet.</summary>
        Private Shared Function SqliteConnectionString(ByVal oleDbConnectionString As String) As String
            Dim oleDb As New DbConnectionStringBuilder With {.ConnectionString = oleDbConnectionString}
            Dim sqlite As New SqliteConnectionStringBuilder With {.FailIfMissing = True}
            sqlite.DataSource = CStr(oleDb("Data Source")).Replace("\"c, "/"c)
            Return sqlite.ConnectionString
        End Function

        ' The command builder fills in the commands of each row here.
        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ''' <summary>Builds the adapter's INSERT, UPDATE and DELETE from its SELECT, with parameters.</summary>
    Friend Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            MyBase.New()
            QuotePrefix = "["
            QuoteSuffix = "]"
            DataAdapter = adapter
        End Sub

        ' SQLite types each value itself.
        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal row As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        ' Called once to attach to a new adapter, and once more to let go of the old one.
        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler CType(adapter, OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating
            Else
                AddHandler CType(adapter, OleDbDataAdapter).RowUpdating, AddressOf OnRowUpdating
            End If
        End Sub

        Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
