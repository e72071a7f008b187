Namespace Utilidades

    ''' <summary>
    ''' Translates a form's texts into the language of the 'M' row of tbl_configuracion, from
    ''' tbl_traducciones; a text with no translation stays as it is.
    ''' </summary>
    Public Class Idiomas

        Public Sub TraducirFormulario(conexion As OleDb.OleDbConnection, formulario As Form)
            Dim vl_traducciones As New Dictionary(Of String, String)
            Using vl_cmd As New OleDb.OleDbCommand("select t.Texto, t.Traduccion from tbl_traducciones t inner join tbl_configuracion c on t.CodIdioma = c.CodIdioma where c.letraConf = ?", conexion)
                vl_cmd.Parameters.AddWithValue("?", "M")
                Using vl_dr As IDataReader = vl_cmd.ExecuteReader()
                    While vl_dr.Read
                        vl_traducciones(CStr(vl_dr("Texto"))) = CStr(vl_dr("Traduccion"))
                    End While
                End Using
            End Using
            Traducir(formulario, vl_traducciones)
        End Sub

        Private Sub Traducir(control As Control, traducciones As Dictionary(Of String, String))
            Dim vl_texto As String = Nothing
            If traducciones.TryGetValue(control.Text, vl_texto) Then control.Text = vl_texto
            For Each c As Control In control.Controls
                Traducir(c, traducciones)
            Next
        End Sub

    End Class

End Namespace
