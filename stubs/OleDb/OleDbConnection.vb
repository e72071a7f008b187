' Stand-in for the Jet OLE DB provider (a Windows DLL) on non-Windows builds: the file that
' "Data Source" names is an SQLite file, opened through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly _sqlite As SqliteConnection
        Private ReadOnly _cadena As String
        Friend ReadOnly _adjuntas As New Collections.Generic.HashSet(Of String)

        Public Sub New(cadena As String)
            _cadena = cadena
            _sqlite = New SqliteConnection("Data Source=" & Archivo(DataSource))
        End Sub

        Public ReadOnly Property ConnectionString As String
            Get
                Return _cadena
            End Get
        End Property

        ''' <summary>The "Data Source" value as written in the connection string.</summary>
        Public ReadOnly Property DataSource As String
            Get
                Dim vl_partes = New Common.DbConnectionStringBuilder() With {.ConnectionString = _cadena}
                Return CStr(vl_partes("Data Source"))
            End Get
        End Property

        ''' <summary>The data source's file name without its extension.</summary>
        Public ReadOnly Property Database As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(Archivo(DataSource))
            End Get
        End Property

        ''' <summary>A backslash in a Jet path stands for the folder separator.</summary>
        Friend Shared Function Archivo(ruta As String) As String
            Return IO.Path.GetFullPath(ruta.Replace("\", "/"))
        End Function

        Public Sub Open()
            _sqlite.Open()
        End Sub

        Public Sub Close()
            _sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _sqlite.Dispose()
        End Sub
    End Class

End Namespace
