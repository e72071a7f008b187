' Each test runs the program's own code on fresh SQLite files, made from the shipped SQL, in the
' startup folder that ConexionBD reads (the test host's folder).
Public Class FormularioTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from files rebuilt from
    ''' BBDD.sql and ConfGeneral.sql rather than whatever an earlier test wrote.
    ''' </summary>
    Public Sub New()
        Dim vl_dir = Application.StartupPath
        Dim vl_sql = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DATOS")
        IO.Directory.CreateDirectory(IO.Path.Combine(vl_dir, "DATOS"))
        ' The files are deleted first because SQLite opens an existing file, and the scripts would
        ' then run on top of old data.
        IO.File.Delete(IO.Path.Combine(vl_dir, "BBDD.mdb"))
        IO.File.Delete(IO.Path.Combine(vl_dir, "DATOS", "ConfGeneral.mdb"))
        Ejecutar(IO.Path.Combine(vl_dir, "BBDD.mdb"), IO.File.ReadAllText(IO.Path.Combine(vl_sql, "BBDD.sql")))
        ' The -1 matches ok=-1 in AbrirConexion, and Disco & WinDir & ".mdb" becomes this folder's
        ' BBDD.mdb, the file made above; the stub turns the trailing backslash into a separator.
        Ejecutar(IO.Path.Combine(vl_dir, "DATOS", "ConfGeneral.mdb"), IO.File.ReadAllText(IO.Path.Combine(vl_sql, "ConfGeneral.sql")) &
                 "insert into ConfPuesto values (-1, '" & vl_dir & "\', 'BBDD', 'SI');")
    End Sub

    ''' <summary>
    ''' Runs the SQL and returns its scalar, which serves both to run the setup scripts and to read
    ''' back single values.
    ''' </summary>
    Private Shared Function Ejecutar(archivo As String, sql As String) As Object
        Using vl_con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & archivo)
            vl_con.Open()
            Using vl_cmd As New Mono.Data.Sqlite.SqliteCommand(sql, vl_con)
                Return vl_cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function Control(formulario As Form, nombre As String) As Control
        ' Find with True also searches nested containers, and indexing with (0) throws when no
        ' control has that name, which fails the test.
        Return formulario.Controls.Find(nombre, True)(0)
    End Function

    <Fact>
    Public Sub Arranca_con_sus_textos_en_castellano()
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            Assert.Equal("COPIA SEGURIDAD", Control(vl_frm, "lblTitulo").Text)
            Assert.Equal("Crear copia de seguridad", Control(vl_frm, "cmdCopia").Text)
            Assert.True(Control(vl_frm, "frSeleccion").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Restaurar_y_cancelar_vuelven_a_la_eleccion()
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            CType(Control(vl_frm, "cmdRestaurarCopia"), Button).PerformClick()
            Assert.True(Control(vl_frm, "Panel_restaurar").Visible)
            ' Choosing restore swaps the selection for Panel_restaurar and hides cmd_Salir;
            ' cancelling must bring both back.
            Assert.False(Control(vl_frm, "cmd_Salir").Visible)
            CType(Control(vl_frm, "bt_cancelar"), Button).PerformClick()
            Assert.True(Control(vl_frm, "frSeleccion").Visible)
            Assert.True(Control(vl_frm, "cmd_Salir").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Restaurar_y_aceptar_cierra_con_la_base_del_directorio_de_trabajo()
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            CType(Control(vl_frm, "cmdRestaurarCopia"), Button).PerformClick()
            ' Each rejected number shows a message box; the timer answers it as a user would.
            Using vl_reloj As New Timer With {.Interval = 200, .Enabled = True}
                ' Closes the most recently opened modal form, so a modal loop waiting for a click
                ' does not block the test thread.
                AddHandler vl_reloj.Tick, Sub() Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(f) f.Modal)?.Close()
                ' A non-digit character must make the number be rejected.
                Control(vl_frm, "txtNumFacInicial").Text = "1000010x"
                Assert.False(vl_frm.guardarNumeroFactura())
                Control(vl_frm, "txtNumFacInicial").Text = "10000050"
                Control(vl_frm, "txtNumRectInicial").Text = "20000020"
                Assert.False(vl_frm.guardarNumeroFactura())
            End Using
            CType(Control(vl_frm, "bt_aceptar"), Button).PerformClick()
            Assert.Equal(DialogResult.OK, vl_frm.DialogResult)
            Assert.False(vl_frm.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub La_incidencia_lleva_los_argumentos_en_orden()
        ' Uses the same ConfPuesto lookup as the program, so this also exercises the row written
        ' in the constructor.
        Dim vl_bd = Utilidades.ConexionBD.AbrirConexion()
        vl_bd.GenerarIncidencia("a", "b", "c", "d", 1, 7, "f")
        vl_bd._conexion.Close()
        ' Joining the columns with | checks the order of all seven at once: a swapped argument
        ' would move its value within the string.
        Assert.Equal("a|b|c|d|1|7|f", Ejecutar(IO.Path.Combine(Application.StartupPath, "BBDD.mdb"),
            "select Programa || '|' || Usuario || '|' || Accion || '|' || Descripcion || '|' || Tipo || '|' || Numero || '|' || Fecha from tbl_incidencias"))
    End Sub

    <Fact>
    Public Sub El_zoom_reduce_el_formulario_y_se_guarda()
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            Dim vl_ancho = vl_frm.Width
            ' The test expects fr_Zoom1 to narrow the form.
            CType(Control(vl_frm, "fr_Zoom1"), Button).PerformClick()
            Assert.True(vl_frm.Width < vl_ancho)
        End Using
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            ' A second form must open at exactly the width now stored in tbl_dimensiones; the
            ' tolerance is 0.
            Assert.Equal(CDbl(Ejecutar(IO.Path.Combine(Application.StartupPath, "BBDD.mdb"), "select ancho from tbl_dimensiones")), vl_frm.Width, 0)
        End Using
    End Sub

    <Fact>
    Public Sub El_color_cambia_y_se_guarda()
        Dim vl_color As Drawing.Color
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            vl_color = vl_frm.BackColor
            CType(Control(vl_frm, "fr_Zoom2"), Button).PerformClick()
            ' fr_Zoom2 must change the colour at once, and the next form built must show that same
            ' colour.
            Assert.NotEqual(vl_color, vl_frm.BackColor)
            vl_color = vl_frm.BackColor
        End Using
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            Assert.Equal(vl_color, vl_frm.BackColor)
            ' NotNull only checks that tbl_colores holds at least one row after the change.
            Assert.NotNull(Ejecutar(IO.Path.Combine(Application.StartupPath, "BBDD.mdb"), "select indice from tbl_colores"))
        End Using
    End Sub

    <Fact>
    Public Sub El_idioma_elegido_traduce_el_siguiente_arranque()
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            Dim vl_bd = Utilidades.ConexionBD.AbrirConexion()
            ' The empty disco and proc arguments are not read by either constructor shown.
            Dim vl_conf As New ConfRegional.frm_Principal(vl_bd._conexion, "", "", New Utilidades.Redimensionar(vl_bd._conexion, "", ""), "CAS")
            vl_conf.Show()
            ' ENG is selected by value, so it must be among the CodIdioma values listed from
            ' tbl_traducciones.
            vl_conf.Controls.OfType(Of ListBox)().First().SelectedItem = "ENG"
            ' Aceptar stores ENG in the 'M' row; the form already open is not retranslated, so the
            ' check is made on a new form.
            vl_conf.Controls.OfType(Of Button)().First().PerformClick()
            vl_bd._conexion.Close()
        End Using
        Using vl_frm As New frm_copiaSeguridad()
            vl_frm.Show()
            ' English texts show that the stored language is applied to a form built after the
            ' change.
            Assert.Equal("Create a backup", Control(vl_frm, "cmdCopia").Text)
            Assert.Equal("BACKUP", Control(vl_frm, "lblTitulo").Text)
        End Using
    End Sub

End Class
