' Stand-in for the Jet OLE DB provider's command (see OleDbConnection.vb). Positional "?"
' parameters pass straight to SQLite; a table written X.dbo.T is table T of the file X.mdb.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _sqlite As SqliteCommand

        Public Sub New(sql As String, conexion As OleDbConnection)
            _sqlite = New SqliteCommand(Tablas(sql, conexion), conexion._sqlite)
        End Sub

        Private Shared Function Tablas(sql As String, conexion As OleDbConnection) As String
            Return Text.RegularExpressions.Regex.Replace(sql, "(\S+)\.dbo\.(\w+)",
                Function(m)
                    Dim vl_archivo = OleDbConnection.Archivo(m.Groups(1).Value & ".mdb")
                    If vl_archivo = OleDbConnection.Archivo(conexion.DataSource) Then Return m.Groups(2).Value
                    Dim vl_alias = "[" & IO.Path.GetFileNameWithoutExtension(vl_archivo) & "]"
                    If Not conexion._adjuntas.Add(vl_alias) Then Return vl_alias & "." & m.Groups(2).Value
                    Using vl_attach As New SqliteCommand("ATTACH DATABASE ? AS " & vl_alias, conexion._sqlite)
                        vl_attach.Parameters.AddWithValue(Nothing, vl_archivo)
                        vl_attach.ExecuteNonQuery()
                    End Using
                    Return vl_alias & "." & m.Groups(2).Value
                End Function)
        End Function

        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return _sqlite.Parameters
            End Get
        End Property

        Public Function ExecuteReader() As IDataReader
            Return _sqlite.ExecuteReader()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return _sqlite.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _sqlite.Dispose()
        End Sub
    End Class

End Namespace
