Imports System.IO.Compression
Imports System.Windows.Forms
Imports NORRENO

''' <summary>
''' A configuration saved in Form5, tasks created from it, run by hand, deleted, and the
''' task grid refresh.
''' </summary>
<Collection("NORRENO")>
Public Class TareasTests
    Inherits Escenario

    ''' <summary>
    ''' Both backup destinations live inside the test's own working folder, so each test starts with
    ''' them empty.
    ''' </summary>
    Private ReadOnly Ruta1 As String = Path.Combine(Carpeta, "r1")
    Private ReadOnly Ruta2 As String = Path.Combine(Carpeta, "r2")
    ''' <summary>
    ''' This is a folder name below CarpetaRaizFTP, where the FTP server keeps its files on this
    ''' machine.
    ''' </summary>
    Private ReadOnly CarpetaFTP As String = "respaldos"

    ''' <summary>
    ''' A new configuration of database VENTAS, saved through Form5 as the user fills it.
    ''' </summary>
    Private Sub GuardarConfiguracion(Optional BaseDatos As String = "VENTAS")
        ' Each batch can run again without harm and ends in SELECT 1, so it returns a result;
        ' CLIENTES is left holding exactly one row.
        Consultar("IF NOT EXISTS (SELECT * FROM sysdatabases WHERE (name = 'VENTAS')) CREATE DATABASE VENTAS; SELECT 1")
        Consultar("USE VENTAS IF OBJECT_ID (N'dbo.CLIENTES', N'U') IS NULL CREATE TABLE CLIENTES(Nombre VARCHAR(60)); DELETE FROM CLIENTES; INSERT INTO CLIENTES(Nombre) VALUES ('Ana'); SELECT 1")
        ' A file already in the FTP folder proves that Button3 reached the server and listed it.
        Directory.CreateDirectory(Path.Combine(CarpetaRaizFTP, CarpetaFTP))
        File.WriteAllText(Path.Combine(CarpetaRaizFTP, CarpetaFTP, "previo_01.zip"), "x")
        ' An empty CodBas makes Form5 save a new configuration rather than edit an existing one.
        BAS_CONFIG.CodBas = ""
        Conex.ConxSQL2 = ""
        Dim Ventana As Form5 = NORRENO.My.MyProject.Forms.Form5
        Ventana.Show()
        Ventana.TextBox1.Text = "DIARIO"
        Ventana.TextBox2.Text = "Respaldo diario"
        Ventana.TextBox3.Text = Ruta1
        Ventana.TextBox4.Text = Ruta2
        Ventana.CheckBox1.Checked = True
        Ventana.NumericUpDown2.Value = 1
        Ventana.CheckBox9.Checked = True
        Ventana.TextBox7.Text = ServidorFTP
        Ventana.TextBox8.Text = UsuarioFTP
        Ventana.TextBox9.Text = ClaveFTP
        Ventana.TextBox10.Text = CarpetaFTP
        Llamar(Ventana, "Button3_Click")
        Assert.Contains("previo_01.zip", Ventana.ListBox1.Items.Cast(Of String))
        Ventana.TextBox11.Text = Instancia
        Ventana.TextBox12.Text = UsuarioSQL
        Ventana.TextBox13.Text = ClaveSQL
        ' Button4 lists the instance's databases into CheckedListBox1; a missing database is not
        ' in that list, so it is added to the list already checked.
        Llamar(Ventana, "Button4_Click")
        If BaseDatos = "VENTAS" Then
            Ventana.CheckedListBox1.SetItemChecked(Ventana.CheckedListBox1.Items.IndexOf("VENTAS"), True)
        Else
            Ventana.CheckedListBox1.Items.Add(BaseDatos, True)
        End If
        ' Saving must also close the form, which the assertion confirms.
        Llamar(Ventana, "Button1_Click")
        Assert.True(Ventana.IsDisposed)
    End Sub

    ''' <summary>
    ''' Tasks created as Form1.Button7 does it, on the grid Form1 loads.
    ''' </summary>
    Private Function CrearTareas() As Form1
        Dim Ventana As New Form1()
        ' The image column is added before the grid is loaded, as Form1 does on load, and the
        ' later refresh test checks it.
        InsertarColumnImagen_DGV(Ventana.MultiData)
        Ventana.CargarDataBas()
        Ventana.DataBas.Rows(0).Selected = True
        ' Every confirmation from Button7 is answered Yes, so the tasks for the selected
        ' configuration are created.
        Using D As New Dialogos(DialogResult.Yes)
            Llamar(Ventana, "Button7_Click")
        End Using
        Return Ventana
    End Function

    <Fact>
    Public Sub Configuracion_SeGuardaConSusBasesFTPYProcedimiento()
        Conectar()
        GuardarConfiguracion()
        Dim Config As DataRow = BAS_CONFIG.MostrarBASCONF("DIARIO").Rows(0)
        Assert.Equal("Respaldo diario", Config("Descrip"))
        ' Both passwords are stored encrypted and must decrypt back to the values typed in Form5.
        Assert.Equal(ClaveSQL, Encriptacion.Desencriptar(Config("DBPasword").ToString()))
        Assert.Equal(ClaveFTP, Encriptacion.Desencriptar(Config("PassFTP").ToString()))
        Assert.Equal(CarpetaFTP, Config("CarpetaFTP"))
        Assert.Equal("VENTAS", BasesDatos.MostrarDatosBD("DIARIO").Rows(0)("NameBD"))
        ' Consultar runs on master, so the backup procedure must exist there.
        Assert.Single(Consultar("SELECT name FROM sysobjects WHERE name='SP_BAS_BACKUP_SOLDANEX'").Rows)

        ' Saving an empty Form5 must show exactly one message and add no second configuration.
        Using D As New Dialogos()
            BAS_CONFIG.CodBas = ""
            NORRENO.My.MyProject.Forms.Form5.Show()
            Llamar(NORRENO.My.MyProject.Forms.Form5, "Button1_Click")
            Assert.Single(D.Mensajes)
        End Using
        Assert.Single(BAS_CONFIG.MostrarBASCONF().Rows)
        NORRENO.My.MyProject.Forms.Form5.Close()
    End Sub

    <Fact>
    Public Sub TareasCreadas_UnaPorBase_ElRefrescoConservaLaFilaYSuImagen()
        Conectar()
        GuardarConfiguracion()
        ' With one database per configuration, each CrearTareas call adds one task, so two calls
        ' give two rows.
        Dim Ventana As Form1 = CrearTareas()
        CrearTareas()
        Ventana.CargarDataTareas()
        ' Loading the tasks must leave the shared connection closed.
        Assert.Equal(ConnectionState.Closed, Conex.cnn.State)
        Assert.Equal(2, Ventana.MultiData.Rows.Count)
        Assert.Equal("VENTAS", Ventana.MultiData.Rows(0).Cells("DeesBD").Value)

        ' Row 1 is made current, and five refresh ticks must keep it current and keep row 0's
        ' status image.
        Ventana.MultiData.CurrentCell = Ventana.MultiData.Rows(1).Cells("CodTarea")
        Dim Elegida As Object = Ventana.MultiData.CurrentRow.Cells("CodTarea").Value
        For i As Integer = 1 To 5
            Llamar(Ventana, "Timer1_Tick")
        Next
        Assert.Equal(Elegida, Ventana.MultiData.CurrentRow.Cells("CodTarea").Value)
        Assert.IsType(Of Drawing.Bitmap)(Ventana.MultiData.Rows(0).Cells("Stat").Value)
    End Sub

    <Fact>
    Public Sub EjecucionManual_TerminaEnEstado1_ConZipCopiaFTPYLog()
        Conectar()
        GuardarConfiguracion()
        Dim Ventana As Form1 = CrearTareas()
        Dim Antes As String() = ConexionTests.Logs()
        ' Button4 as the window runs it, with Timer1 running as after Form1's load, on a thread that
        ' pumps messages: Timer1 must not tick during the run, and must reload the grid after it.
        Dim Contexto As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
        ' This context lets the background worker's completion run on this thread while DoEvents
        ' pumps messages.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim Mango As IntPtr = Ventana.Handle ' the window's handle, without its Load
        Dim TicsEnEjecucion As Integer = 0
        ' This handler only counts ticks that arrive while the backup is running; Timer1's own
        ' reload still runs on every tick.
        AddHandler Ventana.Timer1.Tick, Sub() If Ventana.BackgroundWorker2.IsBusy Then TicsEnEjecucion += 1
        Try
            Ventana.Timer1.Start()
            Llamar(Ventana, "Button4_Click")
            Dim Limite As Date = Now.AddSeconds(60)
            ' The wait stops when the worker finishes, or after 60 seconds, so a hung backup fails
            ' the assertions instead of blocking.
            Do While Ventana.BackgroundWorker2.IsBusy AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.Equal(0, TicsEnEjecucion)
            Assert.Equal(1, Ventana.MultiData.Rows(0).Cells("Estatus").Value)
            ' Changing the status in the database, and then seeing 4 in the grid within 8 seconds,
            ' proves that Timer1 reloads the grid after the run.
            Consultar("USE NORRENO UPDATE BASTAREAS SET Estatus = 4; SELECT 1")
            Limite = Now.AddSeconds(8)
            Do While Ventana.MultiData.Rows(0).Cells("Estatus").Value <> 4 AndAlso Now < Limite
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.Equal(4, Ventana.MultiData.Rows(0).Cells("Estatus").Value)
        Finally
            ' Timer1 is stopped and the earlier context restored even when an assertion fails, so
            ' later tests do not inherit them.
            Ventana.Timer1.Stop()
            Threading.SynchronizationContext.SetSynchronizationContext(Contexto)
        End Try

        Dim Tarea As DataRow = BAS_TAREAS.MostrarBASTAREAS().Rows(0)
        Assert.Equal("Respaldo Exitoso a: VENTAS", Tarea("Coment"))
        ' The zip is a file in Carpeta whose name begins with "r1\VENTAS_". Removing "r1\" gives
        ' the bare name, so "r1\VENTAS_x.zip" becomes "VENTAS_x.zip", and that is the name
        ' expected on the FTP server and inside the archive.
        Dim Zip As String = Directory.GetFiles(Carpeta).Single(Function(a) a.StartsWith(Ruta1 & "\VENTAS_") AndAlso a.EndsWith(".zip"))
        Dim Nombre As String = Path.GetFileName(Zip).Substring("r1\".Length)
        ' Once zipped, the .bak must be gone, and a copy of the zip must exist under Ruta2.
        Assert.False(File.Exists(Zip.Replace(".zip", ".bak")))
        Assert.True(File.Exists(Zip.Replace(Ruta1, Ruta2)))
        Using Archivo As ZipArchive = ZipFile.OpenRead(Zip)
            Assert.EndsWith(Nombre.Replace(".zip", ".bak"), Archivo.Entries.Single().FullName)
        End Using
        ' The upload must arrive in the FTP folder under the bare name, and exactly one new log
        ' must report the task as completed.
        Assert.True(File.Exists(Path.Combine(CarpetaRaizFTP, CarpetaFTP, Nombre)))
        Assert.Contains("Tarea completada", File.ReadAllText(ConexionTests.Logs().Except(Antes).Single()))
    End Sub

    <Fact>
    Public Sub EjecucionManual_BaseInexistente_TerminaEnEstado4_ConElErrorComoComentario()
        Conectar()
        GuardarConfiguracion("NOEXISTE")
        Dim Ventana As Form1 = CrearTareas()
        Dim Mango As IntPtr = Ventana.Handle ' the window's handle, without its Load
        ' The run happens on this thread, so the task row can be read as soon as it returns.
        Ventana.EjecutarRespaldosManual()

        Dim Tarea As DataRow = BAS_TAREAS.MostrarBASTAREAS().Rows(0)
        ' A database the server lacks must end the task in status 4, with a comment that starts
        ' with the error text and names the database.
        Assert.Equal(4, Tarea("Estatus"))
        Assert.StartsWith("Error ejecutando respaldo", Tarea("Coment").ToString())
        Assert.Contains("NOEXISTE", Tarea("Coment").ToString())
    End Sub

    <Fact>
    Public Sub SoloZip_SinZip_ConservaElBak()
        Directory.CreateDirectory(Ruta1 & "\VENTAS_1.zip") ' a folder where the zip goes: it cannot be written
        File.WriteAllText(Ruta1 & "\VENTAS_1.bak", "respaldo")
        ' The zip cannot be written here, so the only backup left is the .bak, and it must survive
        ' the call.
        Call New Form1().GuardarArchivoEnRutas(Ruta1, "", "", "", "VENTAS_1.bak", "1")
        Assert.True(File.Exists(Ruta1 & "\VENTAS_1.bak"), "the only backup was deleted")
    End Sub

    <Fact>
    Public Sub BorrarTareas_SeleccionadasOTodas()
        Conectar()
        GuardarConfiguracion()
        Dim Ventana As Form1 = CrearTareas()
        ' Three tasks are created, and row 1 alone is selected for the first pass.
        CrearTareas()
        CrearTareas()
        Ventana.CargarDataTareas()
        Ventana.MultiData.ClearSelection()
        Ventana.MultiData.Rows(1).Selected = True

        For Each Boton As String In {"Button1_Click", "Button2_Click"}
            ' Button5 opens a modal form, and AlMostrar presses the given button on it once:
            ' Button1 must delete only the selected task, leaving 2, and Button2 must delete all
            ' of them.
            Using D As New Dialogos() With {.AlMostrar = Sub(f) Llamar(f, Boton)}
                Llamar(Ventana, "Button5_Click")
            End Using
            Assert.Equal(If(Boton = "Button1_Click", 2, 0), BAS_TAREAS.MostrarBASTAREAS().Rows.Count)
        Next
    End Sub

End Class
