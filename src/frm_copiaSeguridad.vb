' Backs up the form's Access database into a zip archive chosen by the user, or prepares a restore
' by checking the database location, optionally storing new starting invoice numbers in text files
' and launching a restore script. Both constructors gather the connection, drive and folder
' values, colouring and sizing helpers, then call lanzarPrincipal, which builds the controls,
' paints, scales and translates them. The Load handler then reads the correction counter and
' licence value that later steps use. Panels inside frHijo are shown and hidden to move the user
' from selection to confirmation, and vg_opc records which confirmation cmdAceptar should act on.
Public Class frm_copiaSeguridad

    Dim vg_conexion As OleDb.OleDbConnection
    Dim vg_conexion_informes As OleDb.OleDbConnection

    Dim vg_dimenBase As Utilidades.Redimensionar
    Dim vg_Colores As Utilidades.Colorear

    Dim vg_disco As String
    Dim vg_procesador As String

    Dim vg_ancho_base As Double
    Dim vg_alto_base As Double

    Dim vg_idioma As String
    Dim vg_path_manual_ayuda As String
    Dim vg_nombreBase As String

    Dim vg_traductor As Utilidades.Idiomas

    ''' <summary>
    ''' Holds the pending action: cmdCopia_Click sets it to "COPIA" and cmdAceptar_Click reads it,
    ''' moving a "RESTAURAR" value on to "RESTAURAR_CLAVE".
    ''' </summary>
    Dim vg_opc As String = ""
    Dim vg_conexion_ad As Utilidades.ConexionBD
    Dim vg_auxiliar As String = ""
    ''' <summary>
    ''' Filled in Load from NumEntradas of the row with NumReparacion 1, then passed to
    ''' GenerarIncidencia after every backup; it stays 0 when the row is missing or the column is
    ''' null.
    ''' </summary>
    Dim vg_nRectificado As Integer = 0
    ''' <summary>
    ''' Read from ConfPuesto in Load; a null column becomes "", and when no row matches it keeps
    ''' this initial "".
    ''' </summary>
    Dim vg_licencia_Sincro As String = ""

#Region "Carga y redimension del formulario"
    ''' <summary>
    ''' Uses a connection and sizing helper supplied by the caller, so unlike the parameterless
    ''' constructor it neither opens a connection nor reads the language from tbl_configuracion.
    ''' </summary>
    Public Sub New(conexion As OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String)

        vg_conexion = conexion
        vg_conexion_ad = New Utilidades.ConexionBD(vg_conexion)
        vg_disco = disco
        vg_procesador = proc
        'para que sean administradores y solo importe el nombre
        vg_Colores = New Utilidades.Colorear(vg_conexion, vg_disco, vg_procesador, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & "." + Me.GetType.ToString)
        vg_dimenBase = tamaño
        vg_idioma = idiomaTrad
        vg_path_manual_ayuda = vg_disco & vg_procesador
        vg_nombreBase = obtenerNombreBD()
        lanzarPrincipal()

    End Sub
    ''' <summary>
    ''' Works out its own settings: drive and folder first, because the sizing and colouring helpers
    ''' below take them as arguments.
    ''' </summary>
    Public Sub New()

        ObtenerDisco_Procesador(vg_disco, vg_procesador)
        vg_conexion_ad = Utilidades.ConexionBD.AbrirConexion()
        vg_conexion = vg_conexion_ad._conexion
        vg_dimenBase = New Utilidades.Redimensionar(vg_conexion, vg_disco, vg_procesador)
        'para que sean administradores y solo importe el nombre
        vg_Colores = New Utilidades.Colorear(vg_conexion, vg_disco, vg_procesador, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & "." + Me.GetType.ToString)

        vg_nombreBase = obtenerNombreBD()
        ' Falls back to "CAS" when tbl_configuracion has no row with letraConf 'M', and also when
        ' that row's CodIdioma is null.
        vg_idioma = "CAS"

        vg_path_manual_ayuda = vg_disco & vg_procesador

        Dim RDR As DataTableReader
        RDR = vg_conexion_ad.ConsultaBD_DataTableReader("select CodIdioma from tbl_configuracion where letraConf='M' ")
        If RDR.Read = True Then
            vg_idioma = IIf(IsDBNull(RDR.Item("CodIdioma")) = True, "CAS", RDR.Item("CodIdioma"))
        End If

        lanzarPrincipal()

    End Sub

    ''' <summary>
    ''' Must run after vg_Colores and vg_dimenBase exist, since it calls both right after
    ''' InitializeComponent creates the controls they act on.
    ''' </summary>
    Public Sub lanzarPrincipal()

        InitializeComponent()

        'pintamos
        vg_Colores.ColorearFormulario(Me)

        'cargamos y almacenamos las dimensiones actuales
        vg_dimenBase.ObtenerDimensiones(vg_ancho_base, vg_alto_base)
        ' Scales from the designer size to the stored dimensions, then the next two lines record
        ' the size actually reached as the base for later resize events.
        vg_dimenBase.CambiarTamaño(Me, Me.Width, Me.Height, vg_ancho_base, vg_alto_base, False)
        vg_ancho_base = Me.Width
        vg_alto_base = Me.Height
        ' Translation comes last so it works on controls that already exist and are laid out.
        TraducirFormulario()
    End Sub
    ''' <summary>
    ''' Reads the first ConfPuesto row whose ok column is -1 from ConfGeneral.mdb in the DATOS
    ''' folder under the startup path; when no row matches, both outputs stay empty.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""

        Dim cadena As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DATOS\ConfGeneral.mdb"
        Dim conn As New OleDb.OleDbConnection(cadena)
        Dim RDR As DataTableReader
        conn.Open()

        Dim ad As Utilidades.ConexionBD = New Utilidades.ConexionBD(conn)
        RDR = ad.ConsultaBD_DataTableReader("Select * from ConfPuesto where ok=-1")
        If RDR.Read Then
            disco = CStr(RDR.Item("Disco"))
            procesador = CStr(RDR.Item("WinDir"))
        End If
        conn.Close()


    End Sub
    'traduce el formulario
    Private Sub TraducirFormulario()
        ' "CAS" is the language the designer texts are already in, so only other languages are
        ' translated.
        If vg_idioma <> "CAS" Then
            vg_traductor = New Utilidades.Idiomas
            'traducimos el formulario
            vg_traductor.TraducirFormulario(vg_conexion, Me)
        End If


    End Sub
    ''' <summary>
    ''' Only builds the connection object to ConfGeneral.mdb; it is not opened here.
    ''' </summary>
    Sub AbroConexionInformes()
        Dim cadena As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\DATOS\ConfGeneral.mdb"
        vg_conexion_informes = New OleDb.OleDbConnection(cadena)
    End Sub

    ''' <summary>
    ''' Takes the file name of the connection's data source, but when the connection string contains
    ''' "dat" or "mdb" in any letter case it uses the Database property instead; the result is
    ''' upper-cased, which the case-insensitive comparisons elsewhere rely on.
    ''' </summary>
    Function obtenerNombreBD() As String

        Dim vl_retorno As String = ""

        vl_retorno = Split(IO.Path.GetFileName(vg_conexion.DataSource), "\", 10)(0)

        If LCase(vg_conexion_ad._conexion.ConnectionString).Contains("dat") = True Or
            LCase(vg_conexion_ad._conexion.ConnectionString).Contains("mdb") Then
            vl_retorno = vg_conexion.Database
        End If

        Return UCase(vl_retorno)

    End Function

    ''' <summary>
    ''' Records the size before the user drags, so ResizeEnd knows where the drag started.
    ''' </summary>
    Private Sub frm_copiaSeguridad_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        vg_ancho_base = Me.Width
        vg_alto_base = Me.Height
    End Sub

    ''' <summary>
    ''' Puts the form back to its pre-drag size and lets CambiarTamaño scale from that size to the
    ''' dragged one, then stores the outcome as the new base for the next drag.
    ''' </summary>
    Private Sub frm_copiaSeguridad_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        Dim vl_ancho As Double = Me.Width
        Dim vl_alto As Double = Me.Height
        Me.Width = CInt(vg_ancho_base)
        Me.Height = CInt(vg_alto_base)
        vg_dimenBase.CambiarTamaño(Me, vg_ancho_base, vg_alto_base, vl_ancho, vl_alto, False)
        vg_ancho_base = Me.Width
        vg_alto_base = Me.Height
    End Sub

    Private Sub frm_copiaSeguridad_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Maximizing raises no ResizeBegin/ResizeEnd, so the same scaling from the stored base
        ' size is done here.
        If Me.WindowState = FormWindowState.Maximized Then
            Dim vl_ancho As Double = Me.Width
            Dim vl_alto As Double = Me.Height
            Me.Width = CInt(vg_ancho_base)
            Me.Height = CInt(vg_alto_base)
            vg_dimenBase.CambiarTamaño(Me, vg_ancho_base, vg_alto_base, vl_ancho, vl_alto, False)
            vg_ancho_base = Me.Width
            vg_alto_base = Me.Height
        End If
    End Sub

#End Region

#Region "Zoom, colores e idiomas"
    Private Sub fr_Zoom1_Click(sender As Object, e As EventArgs) Handles fr_Zoom1.Click
        vg_dimenBase.ReducirResolucion(Me)
    End Sub

    Private Sub fr_Zoom1_MouseMove(sender As Object, e As MouseEventArgs) Handles fr_Zoom1.MouseMove
        LblInfo_Zoom1.Visible = True
    End Sub

    Private Sub fr_Zoom1_MouseLeave(sender As Object, e As EventArgs) Handles fr_Zoom1.MouseLeave
        LblInfo_Zoom1.Visible = False
    End Sub

    Private Sub fr_Zoom2_MouseMove(sender As Object, e As MouseEventArgs) Handles fr_Zoom2.MouseMove
        LblInfo_Zoom2.Visible = True
    End Sub

    Private Sub fr_Zoom2_MouseLeave(sender As Object, e As EventArgs) Handles fr_Zoom2.MouseLeave
        LblInfo_Zoom2.Visible = False
    End Sub

    Private Sub fr_Zoom3_MouseMove(sender As Object, e As MouseEventArgs) Handles fr_Zoom3.MouseMove
        LblInfo_Zoom3.Visible = True
    End Sub

    Private Sub fr_Zoom3_MouseLeave(sender As Object, e As EventArgs) Handles fr_Zoom3.MouseLeave
        LblInfo_Zoom3.Visible = False
    End Sub

    Private Sub fr_Zoom4_MouseMove(sender As Object, e As MouseEventArgs) Handles fr_Zoom4.MouseMove
        LblInfo_Zoom4.Visible = True
    End Sub

    Private Sub fr_Zoom4_MouseLeave(sender As Object, e As EventArgs) Handles fr_Zoom4.MouseLeave
        LblInfo_Zoom4.Visible = False
    End Sub

    Private Sub Bandera_MouseMove(sender As Object, e As MouseEventArgs) Handles Bandera.MouseMove
        lblInfo_bandera.Visible = True
    End Sub

    Private Sub Bandera_MouseLeave(sender As Object, e As EventArgs) Handles Bandera.MouseLeave
        lblInfo_bandera.Visible = False
    End Sub

    ''' <summary>
    ''' Advances the colour index and repaints the whole form with the next scheme.
    ''' </summary>
    Private Sub fr_Zoom2_Click(sender As Object, e As EventArgs) Handles fr_Zoom2.Click
        vg_Colores.AumentarIndicecol()
        vg_Colores.ColorearFormulario(Me)
    End Sub

    Private Sub fr_Zoom3_Click(sender As Object, e As EventArgs) Handles fr_Zoom3.Click

    End Sub

    ''' <summary>
    ''' One-shot timer: it turns itself off, then collapses Frame4 to just above the language list.
    ''' </summary>
    Private Sub tmrIdiomas_Tick(sender As Object, e As EventArgs) Handles tmrIdiomas.Tick
        tmrIdiomas.Enabled = False
        Frame4.Height = lbIdiomas.Top - 2
    End Sub
#End Region

#Region "Interface/Controles"
    Private Sub cmd_Salir_Click(sender As Object, e As EventArgs) Handles cmd_Salir.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds vg_conexion_ad around vg_conexion, so it works the same whichever constructor ran.
    ''' </summary>
    Private Sub frm_copiaSeguridad_Load(sender As Object, e As EventArgs) Handles Me.Load

        vg_conexion_ad = New Utilidades.ConexionBD(vg_conexion)

        ' Frame4 holds the zoom, colour and language controls, so they are hidden for this
        ' database name.
        If vg_nombreBase.Contains("SYRAVIO") = True Then
            Me.Frame4.Visible = False
        End If
        Dim vl_dr As DataTableReader

        vl_dr = vg_conexion_ad.ConsultaBD_DataTableReader("select NumEntradas from " + vg_disco + vg_procesador + ".dbo.reparaciones WHERE NumReparacion = 1 ")

        If vl_dr.Read = True Then

            vg_nRectificado = IIf(IsDBNull(vl_dr.Item("NumEntradas")) = True, 0, vl_dr.Item("NumEntradas"))
        End If
        vl_dr.Close()


        vl_dr = vg_conexion_ad.ConsultaBD_DataTableReader("Select licencia from ConfPuesto where ok=-1")

        If vl_dr.Read Then
            Me.vg_licencia_Sincro = IIf(IsDBNull(vl_dr.Item("licencia")) = True, "", vl_dr.Item("licencia"))

        End If

        vl_dr.Close()

        If vg_licencia_Sincro.ToLower = "NO" Then

            Me.GroupBox1.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when no 'F' row exists and 1 when its valor is null; the IIf result is converted
    ''' to Long on assignment.
    ''' </summary>
    Function UltimoNumFactura() As Long
        UltimoNumFactura = 0
        Dim dr As DataTableReader = vg_conexion_ad.ConsultaBD_DataTableReader("select valor from tbl_configuracion where letraconf='F'")
        If dr.Read Then
            UltimoNumFactura = IIf(IsDBNull(dr.Item("valor")) = True, "1", dr.Item("valor"))
        End If
        Return UltimoNumFactura
    End Function

    ''' <summary>
    ''' Same rules as UltimoNumFactura, applied to the 'R' configuration row.
    ''' </summary>
    Function UltimoNumRect() As Long
        UltimoNumRect = 0
        Dim dr As DataTableReader = vg_conexion_ad.ConsultaBD_DataTableReader("select valor from tbl_configuracion where letraconf='R'")
        If dr.Read Then
            UltimoNumRect = IIf(IsDBNull(dr.Item("valor")) = True, "1", dr.Item("valor"))
        End If
        Return UltimoNumRect
    End Function

    ''' <summary>
    ''' Writes the number as ASCII digits with no line break, for example 1234 becomes the text
    ''' "1234"; a negative value such as -5 gives "-5", fails the digits-only pattern and returns
    ''' False without touching the disk.
    ''' </summary>
    Public Function crearArchivo(ruta As String, numero As Integer) As Boolean
        Try
            Dim VL_numero As String
            VL_numero = numero.ToString(System.Globalization.CultureInfo.InvariantCulture)
            ' Validar que el número es entero y >= 0
            If Not System.Text.RegularExpressions.Regex.IsMatch(VL_numero, "^\d+$") Then
                Return False
            End If
            ' Crear el directorio si no existe
            Dim dir As String = IO.Path.GetDirectoryName(ruta)
            If Not String.IsNullOrEmpty(dir) AndAlso Not IO.Directory.Exists(dir) Then
                IO.Directory.CreateDirectory(dir)
            End If
            ' Guardar en archivo temporal primero (más seguro)
            Dim vl_archivoTemp As String = ruta & ".tmp"
            IO.File.WriteAllText(vl_archivoTemp, VL_numero, System.Text.Encoding.ASCII)
            ' Reemplazar archivo original
            If IO.File.Exists(ruta) Then IO.File.Delete(ruta)
            IO.File.Move(vl_archivoTemp, ruta)

            Return True
        Catch
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Reverses crearArchivo: surrounding whitespace is trimmed, so "0042" plus a line break yields
    ''' 42; text that is not all digits, or too large for an Integer, returns False.
    ''' </summary>
    Public Function LeerNumeroFactura(ruta As String, ByRef numero As Integer) As Boolean
        Try
            If Not IO.File.Exists(ruta) Then
                Return False
            End If
            Dim texto As String = IO.File.ReadAllText(ruta, System.Text.Encoding.ASCII).Trim()
            ' Validar que el contenido es un entero >= 0
            If System.Text.RegularExpressions.Regex.IsMatch(texto, "^\d+$") Then
                Return Integer.TryParse(texto, System.Globalization.NumberStyles.None, System.Globalization.CultureInfo.InvariantCulture, numero)
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only fields longer than seven characters are checked, e.g. "10000001"; each must be strictly
    ''' greater than the last number stored in configuration, and fit an Integer, before its file is
    ''' written. When neither field qualifies, either is rejected or a file cannot be written it
    ''' returns False, which stops bt_aceptar_Click.
    ''' </summary>
    Public Function guardarNumeroFactura() As Boolean
        Dim vl_opc As Boolean = False
        Dim vl_numero As Integer
        If txtNumFacInicial.Text.Length > 7 Then
            If Integer.TryParse(txtNumFacInicial.Text, vl_numero) AndAlso vl_numero > UltimoNumFactura() Then
                If Not crearArchivo(Application.StartupPath & "\Selbebex_numeroFactura.txt", vl_numero) Then Return False
                vl_opc = True
            Else
                MsgBox("El numero tiene que ser superior al último número utilizado", vbOKOnly + vbCritical + vbDefaultButton2, "Control de errores")
                Return False
            End If
        End If
        If txtNumRectInicial.Text.Length > 7 Then
            If Integer.TryParse(txtNumRectInicial.Text, vl_numero) AndAlso vl_numero > UltimoNumRect() Then
                If Not crearArchivo(Application.StartupPath & "\Selbebex_numeroRect.txt", vl_numero) Then Return False
                vl_opc = True
            Else
                vl_opc = False
                MsgBox("El numero tiene que ser superior al último número utilizado", vbOKOnly + vbCritical + vbDefaultButton2, "Control de errores")
            End If
        End If

        Return vl_opc

    End Function

    ''' <summary>
    ''' Builds the manual name by removing "COPIA SEGURIDAD" from the title and lower-casing the
    ''' rest, and opens the PDF only when it exists.
    ''' </summary>
    Private Sub BotonAyuda1_Click(sender As Object, e As EventArgs) Handles BotonAyuda1.Click
        If IO.File.Exists(Application.StartupPath & "\Manual_" + LCase(Replace(lblTitulo.Text, "COPIA SEGURIDAD", "")) + ".PDF") Then
            System.Diagnostics.Process.Start(Application.StartupPath & "\Manual_" + LCase(Replace(lblTitulo.Text, "COPIA SEGURIDAD", "")) + ".PDF")
        End If
    End Sub

    ''' <summary>
    ''' Opens the regional settings form without blocking, sharing this form's connection, location
    ''' values, sizing helper and language.
    ''' </summary>
    Private Sub Bandera_Click(sender As Object, e As EventArgs) Handles Bandera.Click
        Dim vl_frm = New ConfRegional.frm_Principal(vg_conexion, vg_disco, vg_procesador, vg_dimenBase, vg_idioma)
        vl_frm.Show()
    End Sub


    ''' <summary>
    ''' Returns to the initial choice between backup and restore.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        Me.frInfo.Visible = False
        Me.fm_boton.Visible = False
        Me.frPidePassword.Visible = False
        Me.frSeleccion.Visible = True

    End Sub

    ''' <summary>
    ''' Acts on what the last button chose through vg_opc; any other value leaves the form
    ''' unchanged.
    ''' </summary>
    Private Sub cmdAceptar_Click(sender As Object, e As EventArgs) Handles cmdAceptar.Click
        If vg_opc = "COPIA" Then

            Call ejecutoCopia()

            Me.frInfo.Visible = False
            Me.fm_boton.Visible = False
            Me.frPidePassword.Visible = False
            Me.frSeleccion.Visible = True
        ElseIf vg_opc = "RESTAURAR" Then

            ' The password panel takes the selection panel's position so it appears in the same
            ' area.
            Me.frPidePassword.Location = Me.frSeleccion.Location
            Me.frInfo.Visible = True
            Me.frPidePassword.Visible = True
            vg_opc = "RESTAURAR_CLAVE"
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selection panel with the information panel in the same position and sets vg_opc
    ''' so that Aceptar starts the backup.
    ''' </summary>
    Private Sub cmdCopia_Click(sender As Object, e As EventArgs) Handles cmdCopia.Click
        ' MOSTRAR INFORMACION
        Me.frInfo.Location = Me.frSeleccion.Location
        Me.frSeleccion.Visible = False
        Me.frInfo.Visible = True
        ' Fixed top offset of 248 pixels for the Aceptar/Cancelar bar within its container.
        Me.fm_boton.Top = 248
        Me.fm_boton.Visible = True
        Me.lblInfo.Text = "Si desea realizar una copia de seguridad de la Base de Datos COPIA SEGURIDAD desde este " &
            "formulario presione Aceptar, en caso de no querer realizar nada o querer posponer la operación pulse Cancelar."

        Me.lblInfoTit.Text = "CREAR UNA NUEVA COPIA SEGURIDAD"
        vg_opc = "COPIA"

    End Sub

    Private Sub ejecutoCopia()
        Dim vl_dialogo As New SaveFileDialog
        vl_dialogo.Filter = ""
        vl_dialogo.FilterIndex = 1
        vl_dialogo.RestoreDirectory = True
        vl_dialogo.FileName = vg_nombreBase & ""
        vl_dialogo.DefaultExt = ""
        If vl_dialogo.ShowDialog() = DialogResult.OK Then
            If vl_dialogo.FileName.Length > 0 Then
                ' DotNetZip opens an existing archive of the same name and adds to it, so the old
                ' file is deleted first to make the archive contain only this backup.
                If IO.File.Exists(vl_dialogo.FileName) Then Kill(vl_dialogo.FileName)
                comprimirBase(vl_dialogo.FileName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the database file at the archive root (empty folder inside the zip), adds a second
    ''' file named after the database if it exists, saves, then records an incident carrying the
    ''' correction counter.
    ''' </summary>
    Private Sub comprimirBase(ByVal ruta As String)
        Dim vl_zip As New Ionic.Zip.ZipFile(ruta)
        vl_zip.AddFile(vg_conexion.DataSource, "")
        If IO.File.Exists(Application.StartupPath & "" & vg_nombreBase & "") Then
            vl_zip.AddFile(Application.StartupPath & "" & vg_nombreBase & "", "")
        End If
        vl_zip.Save()
        MsgBox("", vbOKOnly + vbInformation, "")
        vg_conexion_ad.GenerarIncidencia("", "", "", "", 0, vg_nRectificado, "" & Date.Now.ToString(""))
    End Sub

    ''' <summary>
    ''' Shows the restore panel where the selection panel was and hides Salir, so the user leaves
    ''' this step through bt_aceptar or bt_cancelar.
    ''' </summary>
    Private Sub cmdRestaurarCopia_Click(sender As Object, e As EventArgs) Handles cmdRestaurarCopia.Click
        Me.Panel_restaurar.Location = Me.frSeleccion.Location
        Me.frSeleccion.Visible = False
        Me.Panel_restaurar.Visible = True
        Me.cmd_Salir.Visible = False
        Me.txtNumFacInicial.Focus()
    End Sub

    Private Sub frm_copiaSeguridad_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing


    End Sub

    Private Sub frPidePassword_Paint(sender As Object, e As PaintEventArgs) Handles frPidePassword.Paint

    End Sub

    ''' <summary>
    ''' Shows the running assembly's name in lblDll.
    ''' </summary>
    Private Sub ImagenTitulo_Click(sender As Object, e As EventArgs) Handles ImagenTitulo.Click
        Me.lblDll.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name
        Me.lblDll.Visible = True
    End Sub


#End Region

#Region "Boton ayuda"
#End Region

    ''' <summary>
    ''' Picks the manual file by the upper-cased database name; Process.Start opens it with the
    ''' file's associated program. Any other name has no manual, so nothing opens.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim vl_nombremanual As String = ""
        If vg_nombreBase.ToUpper.Contains("SYRAVIO") = True Then
            vl_nombremanual = "ManCopiSegu_SYR.pdf"
        ElseIf vg_nombreBase.ToUpper.Contains("IXVANOR") = True Then
            vl_nombremanual = "ManCopiSegu_SYR.pdf"
        End If

        If vl_nombremanual <> "" Then Process.Start(vl_nombremanual)

    End Sub

    ''' <summary>
    ''' Undoes cmdRestaurarCopia_Click: hides the restore panel and brings back the selection panel
    ''' and Salir.
    ''' </summary>
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click

        Panel_restaurar.Visible = False
        Me.frSeleccion.Visible = True
        Me.cmd_Salir.Visible = True

    End Sub

    Private Sub bt_aceptar_Click(sender As Object, e As EventArgs) Handles bt_aceptar.Click


        ' Restores only when the open database is the .mdb in the startup folder, compared
        ' case-insensitively; with startup path C:\App and name BBDD the data source must be
        ' C:\APP\BBDD.MDB.
        If UCase(Application.StartupPath & "\" & vg_nombreBase & ".mdb") = UCase(vg_conexion.DataSource) Then
            If vg_licencia_Sincro.ToLower = "NO" Then
                If guardarNumeroFactura() = False Then
                    Exit Sub
                End If
            End If


            ' Which of the two script paths runs depends on whether BBDD.mdb exists in the startup
            ' folder.
            If System.IO.File.Exists(Application.StartupPath & "\" & "\BBDD.mdb") Then
                Process.Start(Application.StartupPath & "\" & vg_nombreBase & "RestBBDD.vbs")
            Else
                Process.Start(Application.StartupPath & "" & "\BBDD" & vg_nombreBase & "RestBBDD.vbs")

            End If

            ' Process.Start does not wait, so the script runs on its own while this form closes
            ' with OK.
            Me.DialogResult = DialogResult.OK
            Me.Close()

        Else

            MsgBox("Solo se pueden restaurar bases de datos en el directorio de trabajo. " + vbCrLf + "Renombre el archivo con el nombre de la base de datos a restaurar y seleccione aceptar. ", vbOKOnly + vbExclamation, "")

        End If

    End Sub

    ''' <summary>
    ''' Opens the backup help article in the system's default browser.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Process.Start("http://support.example/es/knowledgebase/article/backup")
    End Sub
End Class
