Imports System.Windows.Forms
Imports NORRENO

''' <summary>
''' What runs on the SQL Server replacement: first connection, version update, reset, mail settings, the
''' service screen and the window itself.
''' </summary>
<Collection("NORRENO")>
Public Class ConexionTests
    Inherits Escenario

    <Fact>
    Public Sub PrimeraConexion_ClaveErrada_MuestraElErrorDelServidor_ClaveCorrecta_CreaTablasArchivoYEstacion()
        Dim Errada As Dialogos = PrimeraConexion("mala")
        Assert.Contains("Login failed", Errada.Todo)
        ' A refused login must leave no trace: the setting stays empty and no connection file is
        ' written.
        Assert.True(String.IsNullOrEmpty(NORRENO.My.Settings.ConxSQL))
        Assert.False(File.Exists(Conex.Dir_ConexApp))

        ' Conectar repeats the same first connection with the real password, asserts that it
        ' raised no message box at all, and then empties NORRENO's tables.
        Conectar()

        ' Form2 must save exactly the string CadenaMaster builds from the same Entorno values, and
        ' the active row of the connection file must carry that string too.
        Assert.Equal(CadenaMaster(), NORRENO.My.Settings.ConxSQL)
        Dim Activa As DataTable = Conex.MostrarConexEstatus1()
        Assert.Equal("Empresa Prueba", Activa.Rows(0)("Descrip"))
        Assert.Equal(CadenaMaster(), Activa.Rows(0)("CadConex"))
        ' The description comes back through MostrarConexEstatus1 but must not appear in the
        ' file's raw text, so the file is never stored in the clear.
        Assert.DoesNotContain("Empresa Prueba", File.ReadAllText(Conex.Dir_ConexApp))
        ' Escenario sets Conex.IdVersion to "1.0.6", and this station's installation row must hold
        ' it as "106".
        Assert.Equal("106", Conex.MostrarInstal(Conex.Estacion).Rows(0)("IdVersion").ToString())
        ' The mail test later reads TipoEmail back, so the first connection must already have
        ' created that column in BASEMAIL.
        Assert.True(Consultar("USE NORRENO SELECT * FROM BASEMAIL").Columns.Contains("TipoEmail"))
    End Sub

    <Fact>
    Public Sub ListaDeConexiones_BorrarLaUnica_LaQuitaDelArchivo()
        Conectar()
        Dim Lista As Form3 = NORRENO.My.MyProject.Forms.Form3 ' BorrarConexion reads this instance's grid
        Lista.Show()
        ' After Conectar the file holds a single row, and BorrarConexion acts on the selected row
        ' of this form's grid.
        Lista.Conexiones.Rows(0).Selected = True
        Using D As New Dialogos()
            ' Dialogos answers Yes by default, and exactly one message box may appear during the
            ' delete.
            Llamar(Lista, "Button1_Click")
            Assert.Single(D.Mensajes)
        End Using
        Assert.Empty(Conex.MostrarConexiones().Rows)
        Lista.Close()
    End Sub

    <Fact>
    Public Sub Reset_Y_Actualizacion_LaVersionSeComparaComoNumero()
        Conectar()
        Dim Ventana As New Form1()
        ' PictureBox1_Click resets the program: the window must dispose itself and the saved
        ' connection must be emptied.
        Llamar(Ventana, "PictureBox1_Click")
        Assert.True(Ventana.IsDisposed)
        Assert.Equal("", NORRENO.My.Settings.ConxSQL)
        Assert.Equal("SI", Conex.ActualizarVersion())

        ' BotonPres is cleared first so the check below proves that Form10's Button1 set it.
        BotonPres = ""
        Llamar(NORRENO.My.MyProject.Forms.Form10, "Button1_Click")
        Assert.NotEqual("", BotonPres)
        ' With IdVersion still "1.0.6", the answer is NO; "1.0.7" is above that and gives SI,
        ' while "1.0.5" is below it and gives Sup.
        Assert.Equal("NO", Conex.ActualizarVersion())
        Conex.IdVersion = "1.0.7"
        Assert.Equal("SI", Conex.ActualizarVersion())
        Conex.IdVersion = "1.0.5"
        ' Dialogos answers any message box the lower version raises, so the call returns instead
        ' of waiting.
        Using D As New Dialogos()
            Assert.Equal("Sup", Conex.ActualizarVersion())
        End Using
    End Sub

    <Fact>
    Public Sub CorreoGuardadoEsElQueLeeElServicio()
        Conectar()
        Dim Ventana As Form12 = NORRENO.My.MyProject.Forms.Form12
        Ventana.Show()
        Ventana.TextBox1.Text = "127.0.0.1"
        Ventana.TextBox2.Text = "2525"
        Ventana.TextBox3.Text = "respaldos@prueba.local"
        Ventana.TextBox4.Text = "clave.correo"
        Ventana.TextBox5.Text = "NORRENO"
        Ventana.TextBox7.Text = "admin@prueba.local"
        ' The selected index 2 must come back as TipoEmail "2".
        Ventana.ComboBox1.SelectedIndex = 2
        Llamar(Ventana, "Button1_Click")

        ' The stored mail password must differ from the typed one, yet the service's own reader
        ' must decode it back to "clave.correo".
        Assert.NotEqual("clave.correo", Consultar("USE NORRENO SELECT IMailPwd FROM BASEMAIL WHERE IDEmail=1").Rows(0)(0))
        ' A fresh DatosEmail ensures the values checked below come from MostrarConfEmail and not
        ' from an earlier test.
        Email_Installer.DatEmail = New DatosEmail()
        Email_Installer.MostrarConfEmail()
        Assert.Equal("clave.correo", Email_Installer.DatEmail.IMailPwd)
        Assert.Equal("2", Email_Installer.DatEmail.TipoEmail)
        Assert.Equal("admin@prueba.local", Email_Installer.DatEmail.IMailDest1)
    End Sub

    <Fact>
    Public Sub PantallaDelServicio_MuestraElMensajeDelAdministrador_SinCaerse()
        Dim Ventana As New Form11()
        Ventana.Show()
        ' The status label is filled on Show and must be unchanged after the administrator's
        ' message is shown and answered.
        Dim Estado As String = Ventana.Label1.Text
        Assert.NotEqual("", Estado)
        Using D As New Dialogos()
            Llamar(Ventana, "Button2_Click")
            Assert.Single(D.Mensajes)
        End Using
        Assert.Equal(Estado, Ventana.Label1.Text)
        Ventana.Close()
    End Sub

    <Fact>
    Public Sub Ventana_Minimiza_Reloj_YAlCerrarGuardaElLogPendiente()
        Dim Ventana As New Form1()
        Llamar(Ventana, "Button6_Click")
        Assert.Equal(FormWindowState.Minimized, Ventana.WindowState)
        ' Timer2_Tick must write the current time, as hours and minutes, at the end of Label2.
        Llamar(Ventana, "Timer2_Tick")
        Assert.EndsWith(Format(Now, "HH:mm"), Ventana.Label2.Text)

        ' Log files present before closing are set aside, so exactly one new file must appear
        ' after BtnCerrar_Click.
        Dim Antes As String() = Logs()
        ' Unsaved text in the log box is what closing must write out, together with the stop
        ' notice.
        Ventana.RichTextBox1.Text = "Respaldo en curso" & vbCrLf
        Llamar(Ventana, "BtnCerrar_Click")
        Assert.True(Ventana.IsDisposed)
        Assert.Contains("Proceso detenido por usuario", File.ReadAllText(Logs().Except(Antes).Single()))
    End Sub

    ''' <summary>
    ''' Log paths are built as StartupPath &amp; "\LogTareas\Ult_Tarea_..."; where the backslash is
    ''' not a separator, each one lands in the startup folder's parent as one file whose name starts
    ''' with the startup folder's name. For example, with a startup path of /x/bin, the search looks
    ''' in /x for names starting with "bin\LogTareas\Ult_Tarea_".
    ''' </summary>
    Friend Shared Function Logs() As String()
        Dim Prefijo As String = Path.GetFileName(Application.StartupPath) & "\LogTareas\Ult_Tarea_"
        Return Directory.GetFiles(Path.GetDirectoryName(Application.StartupPath)).Where(Function(a) Path.GetFileName(a).StartsWith(Prefijo)).ToArray()
    End Function

End Class
