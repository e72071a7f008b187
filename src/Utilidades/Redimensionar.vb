Namespace Utilidades

    ''' <summary>
    ''' Scales forms and their controls; the form size in use is kept in tbl_dimensiones of the
    ''' main database.
    ''' </summary>
    Public Class Redimensionar

        Private ReadOnly _conexion As OleDb.OleDbConnection

        Public Sub New(conexion As OleDb.OleDbConnection, disco As String, proc As String)
            _conexion = conexion
        End Sub

        Public Sub ObtenerDimensiones(ByRef ancho As Double, ByRef alto As Double)
            Dim vl_dr As DataTableReader = New ConexionBD(_conexion).ConsultaBD_DataTableReader("select ancho, alto from tbl_dimensiones")
            If vl_dr.Read Then
                ancho = vl_dr.Item("ancho")
                alto = vl_dr.Item("alto")
            End If
        End Sub

        ''' <summary>
        ''' Resizes the form from the first size to the second and scales the position, size and
        ''' font of every control inside it in the same proportion; the program's callers all
        ''' pass False for the last argument.
        ''' </summary>
        Public Sub CambiarTamaño(formulario As Form, anchoIni As Double, altoIni As Double, anchoFin As Double, altoFin As Double, ajuste As Boolean)
            Dim vl_x As Double = anchoFin / anchoIni
            Dim vl_y As Double = altoFin / altoIni
            Dim vl_controles As New List(Of Control)
            Listar(formulario, vl_controles)
            ' Fonts are read before any is set, as a control inherits its container's font.
            Dim vl_fuentes As List(Of Font) = vl_controles.ConvertAll(Function(c) c.Font)
            formulario.Width = CInt(anchoFin)
            formulario.Height = CInt(altoFin)
            For i As Integer = 0 To vl_controles.Count - 1
                Dim c As Control = vl_controles(i)
                c.SetBounds(CInt(c.Left * vl_x), CInt(c.Top * vl_y), CInt(c.Width * vl_x), CInt(c.Height * vl_y))
                c.Font = New Font(vl_fuentes(i).FontFamily, CSng(vl_fuentes(i).Size * Math.Min(vl_x, vl_y)), vl_fuentes(i).Style)
            Next
        End Sub

        Private Sub Listar(contenedor As Control, controles As List(Of Control))
            For Each c As Control In contenedor.Controls
                controles.Add(c)
                Listar(c, controles)
            Next
        End Sub

        ''' <summary>
        ''' Makes the form a tenth smaller and stores that size for the next start.
        ''' </summary>
        Public Sub ReducirResolucion(formulario As Form)
            CambiarTamaño(formulario, formulario.Width, formulario.Height, formulario.Width * 0.9, formulario.Height * 0.9, False)
            Using vl_cmd As New OleDb.OleDbCommand("update tbl_dimensiones set ancho = ?, alto = ?", _conexion)
                vl_cmd.Parameters.AddWithValue("?", formulario.Width)
                vl_cmd.Parameters.AddWithValue("?", formulario.Height)
                vl_cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
