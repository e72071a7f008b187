' Lets the user choose the language for the program's texts. The constructor fills the list with
' CAS and then each distinct CodIdioma, preselects the language it is given and scales the form to
' the size stored in tbl_dimensiones. Aceptar writes the selection back through the same
' connection and then closes the form. The connection has to be open both when the form is built
' and when Aceptar is pressed, since both query it directly.
Namespace ConfRegional

    ''' <summary>
    ''' Regional settings: lists CAS and the languages of tbl_traducciones, and Aceptar stores the
    ''' chosen one as CodIdioma of the 'M' row of tbl_configuracion for the next start.
    ''' </summary>
    Public Class frm_Principal
        Inherits Form

        Private ReadOnly vg_conexion As OleDb.OleDbConnection
        Friend WithEvents lbIdiomas As New ListBox With {.Location = New Point(40, 90), .Size = New Size(300, 200)}
        Friend WithEvents cmdAceptar As New Button With {.Text = "Aceptar", .Location = New Point(40, 310), .Size = New Size(140, 40)}

        Public Sub New(conexion As OleDb.OleDbConnection, disco As String, proc As String, tamaño As Utilidades.Redimensionar, idioma As String)
            vg_conexion = conexion
            Text = "Configuración regional"
            ClientSize = New Size(800, 560)
            Controls.Add(New Label With {.Text = "Idioma", .Location = New Point(40, 60)})
            Controls.Add(lbIdiomas)
            Controls.Add(cmdAceptar)
            ' CAS is added by hand, so it is offered even when tbl_traducciones has no rows; the
            ' distinct query adds the others after it.
            lbIdiomas.Items.Add("CAS")
            Dim vl_dr As DataTableReader = New Utilidades.ConexionBD(conexion).ConsultaBD_DataTableReader("select distinct CodIdioma from tbl_traducciones")
            While vl_dr.Read
                lbIdiomas.Items.Add(vl_dr.Item("CodIdioma"))
            End While
            ' The match is by value equality, so a language string such as "ENG" selects the item
            ' read from the table.
            lbIdiomas.SelectedItem = idioma
            Dim vl_ancho, vl_alto As Double
            tamaño.ObtenerDimensiones(vl_ancho, vl_alto)
            ' The ratio is stored size over current size: a form 800 wide with 1200 stored scales
            ' every control's left and width by 1.5, and fonts by the smaller of the two ratios.
            tamaño.CambiarTamaño(Me, Width, Height, vl_ancho, vl_alto, False)
        End Sub

        Private Sub cmdAceptar_Click(sender As Object, e As EventArgs) Handles cmdAceptar.Click
            ' Only an existing 'M' row is changed; Idiomas later reads the language from that same
            ' row.
            Using vl_cmd As New OleDb.OleDbCommand("update tbl_configuracion set CodIdioma = ? where letraConf = ?", vg_conexion)
                ' Jet binds "?" by position, so the language must be added before the row key.
                vl_cmd.Parameters.AddWithValue("?", lbIdiomas.SelectedItem)
                vl_cmd.Parameters.AddWithValue("?", "M")
                vl_cmd.ExecuteNonQuery()
            End Using
            Close()
        End Sub
    End Class

End Namespace
