Namespace Utilidades

    ''' <summary>
    ''' The program's access to its Access databases through an OLE DB connection.
    ''' </summary>
    Public Class ConexionBD

        Public _conexion As OleDb.OleDbConnection

        Public Sub New(conexion As OleDb.OleDbConnection)
            _conexion = conexion
        End Sub

        ''' <summary>
        ''' Opens the main database, Disco &amp; WinDir &amp; ".mdb" of the active ConfPuesto row of
        ''' ConfGeneral.mdb in the DATOS folder under the startup path.
        ''' </summary>
        Public Shared Function AbrirConexion() As ConexionBD
            Dim vl_general As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DATOS\ConfGeneral.mdb")
            vl_general.Open()
            Dim vl_dr As DataTableReader = New ConexionBD(vl_general).ConsultaBD_DataTableReader("Select Disco, WinDir from ConfPuesto where ok=-1")
            vl_general.Close()
            vl_dr.Read()
            Dim vl_conexion As New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & vl_dr.Item("Disco") & vl_dr.Item("WinDir") & ".mdb")
            vl_conexion.Open()
            Return New ConexionBD(vl_conexion)
        End Function

        Public Function ConsultaBD_DataTableReader(sql As String) As DataTableReader
            Dim vl_tabla As New DataTable
            Using vl_cmd As New OleDb.OleDbCommand(sql, _conexion)
                vl_tabla.Load(vl_cmd.ExecuteReader())
            End Using
            Return vl_tabla.CreateDataReader()
        End Function

        ''' <summary>
        ''' Records one row in tbl_incidencias, the arguments in the order of its columns.
        ''' </summary>
        Public Sub GenerarIncidencia(programa As String, usuario As String, accion As String, descripcion As String, tipo As Integer, numero As Integer, fecha As String)
            Using vl_cmd As New OleDb.OleDbCommand("insert into tbl_incidencias (Programa, Usuario, Accion, Descripcion, Tipo, Numero, Fecha) values (?, ?, ?, ?, ?, ?, ?)", _conexion)
                For Each vl_valor In New Object() {programa, usuario, accion, descripcion, tipo, numero, fecha}
                    vl_cmd.Parameters.AddWithValue("?", vl_valor)
                Next
                vl_cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
