' Stand-in for the Jet OLE DB provider's command (see OleDbConnection.vb). Positional "?"
' parameters are numbered for SQLite; a table written X.dbo.T is table T of the file X.mdb.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _sqlite As SqliteCommand

        ''' <summary>
        ''' Unlike the real OleDbCommand, constructing this one can run SQL: an ATTACH for each new
        ''' file named in an X.dbo.T reference.
        ''' </summary>
        Public Sub New(sql As String, conexion As OleDbConnection)
            Dim vl_n = 0
            _sqlite = New SqliteCommand(Text.RegularExpressions.Regex.Replace(Tablas(sql, conexion), "\?",
                Function(m)
                    vl_n += 1
                    Return "@p" & vl_n
                End Function), conexion._sqlite)
        End Sub

        Private Shared Function Tablas(sql As String, conexion As OleDbConnection) As String
            Return Text.RegularExpressions.Regex.Replace(sql, "(\S+)\.dbo\.(\w+)",
                Function(m)
                    Dim vl_archivo = OleDbConnection.Archivo(m.Groups(1).Value & ".mdb")
                    If vl_archivo = OleDbConnection.Archivo(conexion.DataSource) Then Return m.Groups(2).Value
                    Dim vl_alias = "[" & IO.Path.GetFileNameWithoutExtension(vl_archivo) & "]"
                    If Not conexion._adjuntas.Add(vl_alias) Then Return vl_alias & "." & m.Groups(2).Value
                    Using vl_attach As New SqliteCommand("ATTACH DATABASE @archivo AS " & vl_alias, conexion._sqlite)
                        vl_attach.Parameters.AddWithValue("@archivo", vl_archivo)
                        vl_attach.ExecuteNonQuery()
                    End Using
                    Return vl_alias & "." & m.Groups(2).Value
                End Function)
        End Function

        Public ReadOnly Property Parameters As New OleDbParameterCollection(Me)

        Public Function ExecuteReader() As IDataReader
            Return _sqlite.ExecuteReader()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return _sqlite.ExecuteNonQuery()
        End Function

        ' As in OLE DB, parameters go by position: the n-th is bound to the n-th "?" (@pn).
        Public Class OleDbParameterCollection
            Private ReadOnly _comando As OleDbCommand

            Friend Sub New(comando As OleDbCommand)
                _comando = comando
            End Sub

            ''' <summary>
            ''' This returns nothing, whereas the real OleDbParameterCollection.AddWithValue returns
            ''' the new OleDbParameter.
            ''' </summary>
            Public Sub AddWithValue(nombre As String, valor As Object)
                _comando._sqlite.Parameters.AddWithValue("@p" & (_comando._sqlite.Parameters.Count + 1), valor)
            End Sub
        End Class

        Public Sub Dispose() Implements IDisposable.Dispose
            _sqlite.Dispose()
        End Sub
    End Class

End Namespace
