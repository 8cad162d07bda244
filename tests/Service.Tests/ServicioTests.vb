Imports System.Threading
Imports ServiceNORRENO

''' <summary>Service1's members as OnStart joins them to its timers.</summary>
Public Class ServicioTests
    Inherits Base

    ''' <summary>
    ''' A unique recipient per test instance, so Correos picks out only this test's mails from the
    ''' shared mail folder.
    ''' </summary>
    Private ReadOnly Destino As String = "jefe" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@local.test"

    ''' <summary>The service with its data loaded, as after T1's tick.</summary>
    Private Shared Function Cargado() As Service1
        ' Loads the configuration, database and task tables directly, so a test can call the later
        ' steps without waiting for a timer.
        Dim S As New Service1
        S.CargarDataBas()
        Return S
    End Function

    Private Shared Function Bds(ParamArray Nombres() As String) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("NameBD") : DT.Columns.Add("DBServer")
        For Each N In Nombres : DT.Rows.Add(N, Instancia) : Next
        Return DT
    End Function

    Private Sub Correo(Tipo As String)
        ' Inserts IDEmail 1 pointing at the local SMTP server. Because IDEmail is the primary key,
        ' each test calls this only once. The password is stored in EncTo64 form, and Tipo goes
        ' into TipoEmail.
        Sql("USE NORRENO INSERT INTO BASEMAIL VALUES (1,'127.0.0.1','" & PuertoSMTP & "','respaldos@local.test','" &
            Encriptacion.EncTo64("clave") & "','Respaldos','Log de la tarea','" & Destino & "','','','" & Tipo & "')")
    End Sub

    Private Function Correos() As String()
        Return Directory.GetFiles(CarpetaCorreo).Select(Function(F) File.ReadAllText(F)).Where(Function(T) T.Contains(Destino)).ToArray()
    End Function

    Private Function Archivos(Inicio As String) As String()
        ' On Linux, the backslash in paths such as Carpeta & "/r1\x" is part of the file name, so
        ' those files sit directly in Carpeta as "r1\x". This is why Carpeta is searched by
        ' prefix.
        Return Directory.GetFiles(Carpeta).Select(Function(F) Path.GetFileName(F)).Where(Function(F) F.StartsWith(Inicio)).ToArray()
    End Function

    <Fact>
    Public Sub Cada_15_s_carga_conexion_configuraciones_bases_tareas_y_correo()
        Using D As New Dialogos()
            BAS_CONFIG.GuardarConfig(Configuracion("C1"))
            BasesDatos.GuardarBD("C1", Bds("Fuente"))
            BAS_TAREAS.InsertarTarea(Tarea("Fuente"))
            Correo("2")
            ' Cleared, so the next assert proves that Ejecutar1 reloaded the connection itself.
            Conex.ConxSQL1 = Nothing
            Dim S As New Service1
            S.Ejecutar1()
            Assert.Contains("initial catalog = NORRENO", Conex.ConxSQL1)
            Assert.Equal("C1", S.ConF_DT.Rows(0)("CodBas"))
            Assert.Equal("Fuente", S.BASD_DT.Rows(0)("NameBD"))
            Assert.Equal("Fuente", S.BASD_TA.Rows(0)("DeesBD"))
            Assert.Equal(Destino, Email_Installer.DatEmail.IMailDest1)
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub EsTiempo_encola_cuando_la_cuenta_llega_a_CadaMin_por_60()
        Using D As New Dialogos()
            ' With CadaMin 1 the target is 1 × 60 = 60. Starting T at 58, the test expects no task
            ' after the first Ejecutar2 and one task per database after the second.
            BAS_CONFIG.GuardarConfig(Configuracion("C1", Sub(R)
                                                              R("EsTiempo") = "1"
                                                              R("CadaMin") = "1"
                                                          End Sub))
            BasesDatos.GuardarBD("C1", Bds("Fuente", "Otra"))
            Dim S = Cargado()
            S.T = 58
            S.Ejecutar2()
            Assert.Empty(Tareas().Rows)
            S.Ejecutar2()
            Dim Filas = Tareas().Rows.Cast(Of DataRow)
            Assert.Equal({"Fuente", "Otra"}, Filas.Select(Function(R) R("DeesBD").ToString).OrderBy(Function(N) N))
            ' Each queued row carries this station, the config code and its Ruta1, and starts
            ' pending with Estatus 0.
            Assert.All(Filas, Sub(R) Assert.Equal({Conex.Estacion, "C1", Carpeta & "/r1", "0"}, {R("CodEsta"), R("CodBas"), R("Ruta1"), R("Estatus").ToString}))
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub EsDiario_encola_solo_el_dia_y_el_segundo_configurados()
        ' Indexed by DayOfWeek, where Sunday is 0; Dia Mod 7 turns Saturday + 1 (7) into Sunday.
        Dim Dias = {"EsDomingo", "EsLunes", "EsMartes", "EsMiercoles", "EsJueves", "EsViernes", "EsSabado"}
        ' Five seconds ahead, so the setup finishes before the target second. HOY uses today at
        ' Hora, MANANA tomorrow's weekday, and LUEGO today one second later.
        Dim Hora = Now.AddSeconds(5)
        Dim Guardar = Sub(Cod As String, Dia As Integer, Segundos As Integer)
                          BAS_CONFIG.GuardarConfig(Configuracion(Cod, Sub(R)
                                                                          R("EsDiario") = "1"
                                                                          R(Dias(Dia Mod 7)) = "1"
                                                                          R("HoraD") = Format(Hora.AddSeconds(Segundos), "HH:mm:ss")
                                                                      End Sub))
                          BasesDatos.GuardarBD(Cod, Bds(Cod & "BD"))
                      End Sub
        Using D As New Dialogos()
            Guardar("HOY", Hora.DayOfWeek, 0)
            Guardar("MANANA", Hora.DayOfWeek + 1, 0)
            Guardar("LUEGO", Hora.DayOfWeek, 1)
            Dim S = Cargado()
            S.CargarTime()
            Assert.Empty(Tareas().Rows)
            ' Ensures the first CargarTime really ran before Hora; otherwise the empty-table check
            ' would prove nothing.
            Assert.True(Now < Hora.AddSeconds(-0.2))
            Do While Format(Now, "HH:mm:ss") <> Format(Hora, "HH:mm:ss")
                Thread.Sleep(20)
            Loop
            S.CargarTime()
            ' Only HOY is queued: MANANA has the wrong day and LUEGO's second has not yet come.
            Assert.Equal({"HOYBD"}, Tareas().Rows.Cast(Of DataRow).Select(Function(R) R("DeesBD").ToString))
            ' LUEGO's second passes with no tick (a late tick, or T2 stopped while backups run): the next tick
            ' queues it, and another tick in that same second queues nothing more.
            Do While Format(Now, "HH:mm:ss") <= Format(Hora.AddSeconds(1), "HH:mm:ss")
                Thread.Sleep(20)
            Loop
            S.CargarTime()
            S.CargarTime()
            ' HOY is not queued a second time by the later ticks.
            Assert.Equal({"HOYBD", "LUEGOBD"}, Tareas().Rows.Cast(Of DataRow).Select(Function(R) R("DeesBD").ToString))
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub Cada_minuto_ejecuta_las_tareas_pendientes_de_esta_estacion()
        ' The task's CarpetaFTP is Carpeta's own name, so uploads land in this folder under the
        ' FTP root.
        Dim Ftp = Path.Combine(CarpetaRaizFTP, Path.GetFileName(Carpeta))
        Directory.CreateDirectory(Ftp)
        Directory.CreateDirectory(Carpeta & "/r2")
        ' Files three days old in the FTP folder and in r2; with EliminaDias 1, the run is
        ' expected to delete both.
        For Each Viejo In {Ftp & "/Viejo_1.zip", Carpeta & "/r2/Viejo_1.zip"}
            File.WriteAllText(Viejo, "")
            File.SetLastWriteTime(Viejo, Now.AddDays(-3))
        Next
        Using D As New Dialogos()
            Fuente()
            ' The task that runs: zip only, extra copies to r2 and r4, upload by FTP, and removal
            ' of files older than one day.
            BAS_TAREAS.InsertarTarea(Tarea("Fuente", Sub(R)
                                                         R("SoloComp") = "1"
                                                         R("Ruta2") = Carpeta & "/r2"
                                                         R("Ruta4") = Carpeta & "/r4"
                                                         R("EsFTP") = "1"
                                                         R("ServerFTP") = ServidorFTP
                                                         R("UserFTP") = UsuarioFTP
                                                         R("PassFTP") = Encriptacion.Encriptar(ClaveFTP)
                                                         R("CarpetaFTP") = Path.GetFileName(Carpeta)
                                                         R("EliminaDias") = "1"
                                                     End Sub))
            BAS_TAREAS.InsertarTarea(Tarea("Fuente", Sub(R) R("CodEsta") = "OTRA"))
            BAS_TAREAS.InsertarTarea(Tarea("Fuente"))
            ' The third task is marked Realizado beforehand; row 2 is the third insert, because
            ' Tareas orders by CodTarea.
            BAS_TAREAS.CambiarStatusTarea(Tareas().Rows(2)("CodTarea").ToString, 1)
            Dim S = Cargado()
            S.M = 59
            S.Ejecutar3()
            ' Waits up to 60 seconds for BackgroundWorker1 to finish the backups started by
            ' Ejecutar3.
            Dim Limite = Now.AddSeconds(60)
            Do While S.BackgroundWorker1.IsBusy AndAlso Now < Limite
                Thread.Sleep(100)
            Loop
            S.T2.Stop()
            Dim T = Tareas()
            ' Only the first task ran. The other station's task stays 0, and the task already
            ' marked 1 gets no comment, so it was not run again.
            Assert.Equal({"1", "Respaldo Exitoso a: Fuente"}, {T.Rows(0)("Estatus").ToString, T.Rows(0)("Coment").ToString})
            Assert.Equal({"0", ""}, {T.Rows(1)("Estatus").ToString, T.Rows(1)("Coment").ToString})
            Assert.Equal({"1", ""}, {T.Rows(2)("Estatus").ToString, T.Rows(2)("Coment").ToString})
            ' Single means that, with SoloComp 1, the .bak was removed and only the zip is left in
            ' r1. Substring(3) strips "r1\" to give the bare zip name.
            Dim Zip = Assert.Single(Archivos("r1\Fuente_")).Substring(3)
            Assert.EndsWith(".zip", Zip)
            ' The same zip was copied to r2 and r4, and no other "r" file was written.
            Assert.Equal({"r2\" & Zip, "r4\" & Zip}, Archivos("r").Where(Function(F) Not F.StartsWith("r1")).OrderBy(Function(F) F))
            Assert.True(File.Exists(Ftp & "/" & Zip))
            Assert.False(File.Exists(Ftp & "/Viejo_1.zip"))
            Assert.False(File.Exists(Carpeta & "/r2/Viejo_1.zip"))
            ' RutaLog was reset in the constructor, so the log read here was written by this run.
            Dim Log = File.ReadAllText(Utilitarios.RutaLog)
            Assert.Contains("Respaldo Exitoso a: Fuente", Log)
            Assert.Contains("enviado con exito", Log)
            Assert.Contains("Estatus modificado a Realizado", Log)
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub Un_respaldo_fallido_queda_en_4_con_su_error()
        Using D As New Dialogos()
            Fuente()
            BAS_TAREAS.InsertarTarea(Tarea("NoExiste"))
            ' EjecutarRespaldos runs synchronously here. The missing database leaves the task at
            ' Estatus 4, with the error text as its comment.
            Cargado().EjecutarRespaldos()
            Assert.Equal("4", Tareas().Rows(0)("Estatus").ToString)
            Assert.StartsWith("Error ejecutando respaldo", Tareas().Rows(0)("Coment").ToString)
            Assert.Contains("Estatus modificado a Error", File.ReadAllText(Utilitarios.RutaLog))
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub Solo_zip_conserva_el_bak_si_no_se_pudo_comprimir()
        Directory.CreateDirectory(Carpeta & "/r1\Fuente_1.zip") ' a folder where the zip goes: it cannot be written
        File.WriteAllText(Carpeta & "/r1\Fuente_1.bak", "respaldo")
        Dim S As New Service1
        ' Only Ruta1 is given and SoloComp is "1". Because the zip cannot be written, the .bak
        ' must be kept.
        S.GuardarArchivoEnRutas(Carpeta & "/r1", "", "", "", "Fuente_1.bak", "1")
        Assert.True(File.Exists(Carpeta & "/r1\Fuente_1.bak"), "the only backup was deleted")
    End Sub

    <Fact>
    Public Sub El_log_va_por_correo_segun_TipoEmail()
        ' Each run starts from one fresh task with the given Ruta1, and may add at most one mail
        ' for Destino.
        Dim Correr = Sub(Ruta1 As String)
                         Sql("USE NORRENO DELETE FROM BASTAREAS")
                         BAS_TAREAS.InsertarTarea(Tarea("Fuente", Sub(R) R("Ruta1") = Ruta1))
                         Cargado().EjecutarRespaldos()
                     End Sub
        Using D As New Dialogos()
            Fuente()
            Correo("2")
            Correr(Carpeta & "/r1")
            Dim Uno = Assert.Single(Correos())
            ' With TipoEmail 2, a successful run mails the log as an attachment named after the
            ' last task.
            Assert.Contains("attachment; filename=", Uno.ToLower())
            Assert.Contains("Ult_Tarea_", Uno)
            Sql("USE NORRENO UPDATE BASEMAIL SET TipoEmail='1'")
            Correr(Carpeta & "/r1")
            ' With TipoEmail 1, a successful run sends nothing new; the run below with an empty
            ' Ruta1 does add a mail.
            Assert.Single(Correos())
            Correr("")
            Assert.Equal(2, Correos().Length)
            Sql("USE NORRENO UPDATE BASEMAIL SET TipoEmail='2', IMailHost=''")
            Correr(Carpeta & "/r1")
            ' An empty IMailHost sends no mail even with TipoEmail 2.
            Assert.Equal(2, Correos().Length)
            SinMensajes(D)
        End Using
    End Sub

    ''' <summary>
    ''' The service under mono-service: paused with SIGUSR1 the queued task stays pending past the next
    ''' minute, continued with SIGUSR2 it runs, and SIGTERM stops the service.
    ''' </summary>
    <Fact>
    Public Sub Mono_service_pausa_continua_y_ejecuta_una_tarea_encolada()
        Using D As New Dialogos()
            Fuente()
            BAS_TAREAS.InsertarTarea(Tarea("Fuente"))
        End Using
        Dim Cerrojo = Carpeta & "/servicio.lock"
        ' mono-service runs the assembly as a daemon in Carpeta and writes its process id to the
        ' lock file given by -l.
        Dim Inicio As New ProcessStartInfo("mono-service", "-d:" & Carpeta & " -l:" & Cerrojo & " " & GetType(Service1).Assembly.Location) With {
            .UseShellExecute = False, .WorkingDirectory = Carpeta}
        ' The launcher returns once the daemon has started, so readiness is detected by polling
        ' the lock file.
        Process.Start(Inicio).WaitForExit()
        Assert.True(SpinWait.SpinUntil(Function() File.Exists(Cerrojo) AndAlso File.ReadAllText(Cerrojo).Trim() <> "", 10000), "no lock file")
        Dim Pid = File.ReadAllText(Cerrojo).Trim()
        Dim Senal = Sub(Nombre As String) Process.Start("kill", "-" & Nombre & " " & Pid).WaitForExit()
        Try
            Thread.Sleep(5000)
            Senal("USR1")
            ' Seventy seconds spans at least one minute boundary, so a paused service that still
            ' ran the task would have changed its Estatus.
            Thread.Sleep(70000)
            Assert.True(Directory.Exists("/proc/" & Pid), "the service ended on SIGUSR1")
            Assert.Equal("0", Tareas().Rows(0)("Estatus").ToString)
            Senal("USR2")
            Dim Limite = Now.AddSeconds(120)
            ' Polls for up to 120 seconds after the continue signal for the task to reach Estatus
            ' 1.
            Do While Tareas().Rows(0)("Estatus").ToString <> "1" AndAlso Now < Limite
                Thread.Sleep(1000)
            Loop
            Assert.Equal("Respaldo Exitoso a: Fuente", Tareas().Rows(0)("Coment").ToString)
            ' With SoloComp "0", both the .bak and the .zip stay in r1.
            Assert.Equal({".bak", ".zip"}, Archivos("r1\Fuente_").Select(Function(F) Path.GetExtension(F)).OrderBy(Function(E) E))
        Finally
            ' Sent in Finally, so the daemon never outlives the test. It counts as stopped once
            ' /proc reports state Z or its stat file can no longer be read.
            Senal("TERM")
            Assert.True(SpinWait.SpinUntil(Function()
                                               Try
                                                   Return File.ReadAllText("/proc/" & Pid & "/stat").Contains(") Z ")
                                               Catch
                                                   Return True
                                               End Try
                                           End Function, 20000), "the service did not stop")
        End Try
    End Sub
End Class
