' Keeps a colour scheme for each named form. The constructor reads that form's stored index,
' ColorearFormulario paints with it, and AumentarIndicecol steps it and saves it. The index is
' state shared by these methods, so a caller that steps it must call ColorearFormulario again to
' see the new colour.
Namespace Utilidades

    ''' <summary>
    ''' Paints a form with one of a fixed set of background colours; the index chosen for each
    ''' form is kept in tbl_colores of the main database.
    ''' </summary>
    Public Class Colorear

        ''' <summary>
        ''' The stored index is a position in this array, so reordering it changes the colour of
        ''' every saved form, and the order here is the order AumentarIndicecol steps through.
        ''' </summary>
        Private Shared ReadOnly Esquemas As Color() = {Color.FromArgb(45, 45, 48), Color.MidnightBlue, Color.DarkGreen, Color.Maroon}

        Private ReadOnly _conexion As OleDb.OleDbConnection
        Private ReadOnly _formulario As String
        ''' <summary>
        ''' Stays 0, the first scheme, when tbl_colores has no row for this form.
        ''' </summary>
        Private _indice As Integer = 0

        Public Sub New(conexion As OleDb.OleDbConnection, disco As String, proc As String, formulario As String)
            _conexion = conexion
            _formulario = formulario
            Using vl_cmd As New OleDb.OleDbCommand("select indice from tbl_colores where formulario = ?", _conexion)
                vl_cmd.Parameters.AddWithValue("?", _formulario)
                Using vl_dr As IDataReader = vl_cmd.ExecuteReader()
                    ' Mod folds a stored index of 4 or more back into range: a stored 6 gives
                    ' scheme 2.
                    If vl_dr.Read Then _indice = CInt(vl_dr("indice")) Mod Esquemas.Length
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Gives the form and every panel inside it the current scheme's background.
        ''' </summary>
        Public Sub ColorearFormulario(formulario As Control)
            ' Only forms and panels are painted; other controls keep their colour, but the
            ' recursion below still visits their children.
            If TypeOf formulario Is Form OrElse TypeOf formulario Is Panel Then formulario.BackColor = Esquemas(_indice)
            For Each c As Control In formulario.Controls
                ColorearFormulario(c)
            Next
        End Sub

        Public Sub AumentarIndicecol()
            ' The index wraps round: from 3 the next one is 0.
            _indice = (_indice + 1) Mod Esquemas.Length
            Using vl_cmd As New OleDb.OleDbCommand("update tbl_colores set indice = ? where formulario = ?", _conexion)
                vl_cmd.Parameters.AddWithValue("?", _indice)
                vl_cmd.Parameters.AddWithValue("?", _formulario)
                ' A count above zero means the form's row existed; otherwise the insert below
                ' creates it, so a form gets its row on its first change.
                If vl_cmd.ExecuteNonQuery() > 0 Then Return
            End Using
            Using vl_cmd As New OleDb.OleDbCommand("insert into tbl_colores (indice, formulario) values (?, ?)", _conexion)
                vl_cmd.Parameters.AddWithValue("?", _indice)
                vl_cmd.Parameters.AddWithValue("?", _formulario)
                vl_cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
