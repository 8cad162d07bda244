' Runs a Windows service that turns configured backup schedules into task rows and then carries
' out the pending tasks for this station. A 15-second timer reloads configuration, target
' databases and tasks. One 1-second timer checks each configuration row against the clock and
' inserts due tasks through CrearTarea. A second 1-second timer starts a background worker roughly
' once a minute to run EjecutarRespaldos, which backs up, compresses, copies, uploads and prunes
' files, logging and updating task status as it goes. CargarTime hands each row to CrearTarea
' through the class fields, and a backup run pauses the scheduling timer until the worker's
' completion handler restarts it.
Imports System.ServiceProcess
Imports System.Timers
Imports System.IO.Compression

Public Class Service1
    ''' <summary>
    ''' The field initializers build timers here, but OnStart replaces all three with new instances
    ''' before wiring handlers, so only the ones created there ever tick.
    ''' </summary>
    Public T1 As Timers.Timer = New Timers.Timer()
    Public T2 As Timers.Timer = New Timers.Timer()
    Public T3 As Timers.Timer = New Timers.Timer()

    ''' <summary>
    ''' These start as empty tables; until T1 first fires, about 15 s after start, CargarTime loops
    ''' over no rows and EjecutarRespaldos finds no tasks.
    ''' </summary>
    Public ConF_DT As DataTable = New DataTable
    Public BASD_DT As DataTable = New DataTable
    Public BASD_TA As DataTable = New DataTable
    Public Dia As String
    Public Hora As String
    Public HoraAnt As Date
    ''' <summary>
    ''' T counts T2 ticks since start and drives the every-CadaMin schedule; M counts T3 ticks and
    ''' goes back to 0 on reaching 60.
    ''' </summary>
    Public T As Integer
    Public M As Integer
    ''' <summary>
    ''' EsLunes through DBPasword hold the values of the configuration row CargarTime is processing;
    ''' CrearTarea reads them, so they must be set from a row before CrearTarea is called for that
    ''' row.
    ''' </summary>
    Public EsLunes As Integer
    Public EsMartes As Integer
    Public EsMiercoles As Integer
    Public EsJueves As Integer
    Public EsViernes As Integer
    Public EsSabado As Integer
    Public EsDomingo As Integer
    Public EsTiempo As Integer
    Public EsDiario As Integer
    Public CadaMin As Integer
    Public EsFTP As Integer
    Public SoloComp As Integer
    Public EliminaDias As Integer
    Public Ruta1 As String
    Public Ruta2 As String
    Public Ruta3 As String
    Public Ruta4 As String
    Public HoraT As String
    Public Descrip As String
    Public DBServer As String
    Public DBUser As String
    Public DBPasword As String
    ''' <summary>
    ''' Each timer raises Elapsed on a pool thread, so the three handlers can run at the same time
    ''' and share the fields above; T1 does no load at start, so the first configuration arrives
    ''' after its first 15 s interval.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        T1 = New Timers.Timer()
        T2 = New Timers.Timer()
        T3 = New Timers.Timer()

        AddHandler T1.Elapsed, Sub() Ejecutar1()
        AddHandler T2.Elapsed, Sub() Ejecutar2()
        AddHandler T3.Elapsed, Sub() Ejecutar3()

        T1.Interval = 15000
        T2.Interval = 1000
        T3.Interval = 1000

        T1.Start()
        T2.Start()
        T3.Start()

    End Sub
    ''' <summary>
    ''' Besides the reload after each backup run, this 15-second reload is how tasks inserted by
    ''' CrearTarea reach BASD_TA.
    ''' </summary>
    Public Sub Ejecutar1()
        CargarDataBas()

    End Sub
    Public Sub Ejecutar2()

        ' T is never reset, and T2 is stopped while backups run. Intervals are therefore measured
        ' in counted ticks since start, not wall-clock time; a backup lasting 40 s pushes later
        ' interval tasks back by about 40 s.
        ' Ticks run on pool threads: a slow tick and the next one take turns, so the shared fields and
        ' HoraAnt belong to one tick at a time.
        SyncLock T2
            T = T + 1
            CargarTime()
        End SyncLock

    End Sub
    ''' <summary>
    ''' M counts 1-second ticks, so the worker is launched about once a minute; if the previous run
    ''' is still busy, that is logged and the count restarts, so the next attempt comes another 60
    ''' ticks later.
    ''' </summary>
    Public Sub Ejecutar3()
        M = M + 1
        If M = 60 Then
            If Not BackgroundWorker1.IsBusy Then

                BackgroundWorker1.WorkerSupportsCancellation = True
                BackgroundWorker1.RunWorkerAsync()

            Else
                Utilitarios.LogStatusSync("..............................Ocupado..............................")
            End If

            M = 0
        End If


    End Sub


    ''' <summary>
    ''' Stopping T3 prevents further backup runs from being launched; a run already in the worker is
    ''' not cancelled here.
    ''' </summary>
    Protected Overrides Sub OnStop()
        T3.Stop()
    End Sub

    ''' <summary>
    ''' Pausing halts only the backup launcher; OnContinue restarts it, and M keeps the count it
    ''' had, so the first launch after resuming can come in under 60 s.
    ''' </summary>
    Protected Overrides Sub OnPause()

        T3.Stop()
    End Sub

    Protected Overrides Sub OnContinue()

        T3.Start()
    End Sub



    ''' <summary>
    ''' Runs on the worker thread; EjecutarRespaldos catches its own exceptions, so the completion
    ''' handler is reached after a normal finish.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        EjecutarRespaldos()
    End Sub

    ''' <summary>
    ''' Restarts the scheduling timer that EjecutarRespaldos stops when it has tasks, whether or not
    ''' it was stopped this time, then reloads tasks so the next run sees the statuses this run
    ''' wrote.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        T2.Start()
        T2.Interval = 1000
        CargarDataTareas()
    End Sub
    ''' <summary>
    ''' Each call replaces ConF_DT, BASD_DT and BASD_TA with new tables; a thread already reading
    ''' one keeps the table it fetched, which is why CargarTime copies ConF_DT into a local. Turning
    ''' off Expect100Continue stops HTTP requests managed by ServicePointManager from sending the
    ''' Expect: 100-continue header and waiting for its reply.
    ''' </summary>
    Public Sub CargarDataBas()
        Utilitarios.Configuracion_Regional_Personalizado()
        System.Net.ServicePointManager.Expect100Continue = False
        Conex.CadConexDLL()
        ConF_DT = BAS_CONFIG.MostrarBASCONF("")
        BASD_DT = BasesDatos.MostrarDatosBD("")
        CargarDataTareas()
        Email_Installer.MostrarConfEmail()
    End Sub

    Public Sub CargarDataTareas()
        BASD_TA = BAS_TAREAS.MostrarBASTAREAS()

    End Sub
    ''' <summary>
    ''' Runs once per T2 tick under the lock. For each configuration row it copies the row into the
    ''' shared fields and decides whether a task is due: by weekday and time of day when EsDiario is
    ''' 1, otherwise by the tick counter when EsTiempo is 1. A row with neither flag never schedules
    ''' anything.
    ''' </summary>
    Public Sub CargarTime()


        Dim Ahora As Date = Now
        Dia = Format(Ahora, "dddd")
        Hora = Format(Ahora, "HH:mm:ss")
        ' On the first tick HoraAnt is still its default, so the window becomes the one second
        ' before now; a HoraD that fell before service start is not caught up.
        Dim Desde As Date = If(HoraAnt = Nothing, Ahora.AddSeconds(-1), HoraAnt)
        HoraAnt = Ahora
        ' T1 may replace ConF_DT during the loop; this tick keeps the table it started with.
        Dim Conf As DataTable = ConF_DT

        For index As Integer = 0 To Conf.Rows.Count - 1
            Dim CurrentRow As DataRow = Conf.Rows(index)

            BAS_CONFIG.CodBas = CurrentRow("CodBas").ToString
            Descrip = CurrentRow("Descrip").ToString
            ' These assignments convert column values to Integer implicitly; a DBNull or
            ' non-numeric value throws, which ends this tick's loop, so later rows are not checked
            ' on that tick.
            SoloComp = CurrentRow("SoloComp")
            EsTiempo = CurrentRow("EsTiempo")
            EsDiario = CurrentRow("EsDiario")

            EsLunes = CurrentRow("EsLunes")
            EsMartes = CurrentRow("EsMartes")
            EsMiercoles = CurrentRow("EsMiercoles")
            EsJueves = CurrentRow("EsJueves")
            EsViernes = CurrentRow("EsViernes")
            EsSabado = CurrentRow("EsSabado")
            EsDomingo = CurrentRow("EsDomingo")

            CadaMin = CurrentRow("CadaMin")
            Ruta1 = CurrentRow("Ruta1").ToString
            Ruta2 = CurrentRow("Ruta2").ToString
            Ruta3 = CurrentRow("Ruta3").ToString
            Ruta4 = CurrentRow("Ruta4").ToString

            ' EliminaDias goes through ToString and then a string-to-Integer conversion, so an
            ' empty value throws the same way.
            EliminaDias = CurrentRow("EliminaDias").ToString
            EsFTP = CurrentRow("EsFTP")
            ' The BAS_FTP and BAS_CONFIG members set in this loop are read back by CrearTarea for
            ' this same row.
            BAS_FTP.ServerFTP = CurrentRow("ServerFTP").ToString
            BAS_FTP.UserFTP = CurrentRow("UserFTP").ToString
            BAS_FTP.PassFTP = CurrentRow("PassFTP").ToString
            BAS_FTP.CarpetaFTP = CurrentRow("CarpetaFTP").ToString
            DBServer = CurrentRow("DBServer").ToString
            DBUser = CurrentRow("DBUser").ToString
            DBPasword = CurrentRow("DBPasword").ToString

            ' HoraD is turned into "HH:mm:ss" text, read below as a time of today; a value CDate
            ' cannot read throws here.
            HoraT = Format(CDate(CurrentRow("HoraD").ToString), "HH:mm:ss")
            ' Due when today's HoraT falls after the previous tick and up to this one, so a second with
            ' no tick, late or while T2 is stopped for backups, is caught by the next tick, and a second
            ' with two ticks queues once. A clock set back queues nothing until it passes the last tick.
            Dim Cuando As Date = Ahora.Date.Add(TimeSpan.Parse(HoraT))
            Dim Toca As Boolean = Cuando > Desde And Cuando <= Ahora

            ' EsDiario takes priority: a row with both EsDiario and EsTiempo set follows only the
            ' weekday schedule.
            If EsDiario = 1 Then
                ' Dia comes from the current culture, so these checks only match when it yields
                ' Spanish day names spelled exactly like this, accents included.
                If Dia = "lunes" And EsLunes = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "martes" And EsMartes = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "miércoles" And EsMiercoles = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "jueves" And EsJueves = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "viernes" And EsViernes = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "sábado" And EsSabado = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)

                ElseIf Dia = "domingo" And EsDomingo = 1 And Toca Then
                    CrearTarea(BAS_CONFIG.CodBas)
                End If
            ElseIf EsTiempo = 1 Then
                ' R is the Double quotient written as text, and Integer.TryParse succeeds only
                ' when it has no fraction, that is when T is an exact multiple of CadaMin*60. With
                ' CadaMin 5, T = 600 gives "2" and queues a task, while T = 601 gives a fractional
                ' text and does not; CadaMin 0 makes the quotient infinite, which never parses.
                Dim R As String = T / (CadaMin * 60)
                Dim L As Integer
                If R <> "0" Then
                    If Integer.TryParse(R, L) Then
                        CrearTarea(BAS_CONFIG.CodBas)
                    Else
                    End If

                End If

            End If

        Next

    End Sub
    ''' <summary>
    ''' Builds one task row per database listed under CodBas_F in BASD_DT, fills every row with the
    ''' schedule values CargarTime left in the shared fields, and passes the whole table to
    ''' BAS_TAREAS.InsertarTarea in one call. An empty code inserts nothing; a code with no
    ''' databases still sends an empty table.
    ''' </summary>
    Public Sub CrearTarea(ByRef CodBas_F As String)

        If CodBas_F <> "" Then

            Dim InsertTarea As DataTable = New DataTable

            InsertTarea.Columns.Add("DeesBD")
            InsertTarea.Columns.Add("SoloComp")
            InsertTarea.Columns.Add("Ruta1")
            InsertTarea.Columns.Add("Ruta2")
            InsertTarea.Columns.Add("Ruta3")
            InsertTarea.Columns.Add("Ruta4")
            InsertTarea.Columns.Add("EsFTP")

            InsertTarea.Columns.Add("ServerFTP")
            InsertTarea.Columns.Add("UserFTP")
            InsertTarea.Columns.Add("PassFTP")
            InsertTarea.Columns.Add("CarpetaFTP")
            InsertTarea.Columns.Add("EliminaDias")

            InsertTarea.Columns.Add("CodBas")
            InsertTarea.Columns.Add("DesBas")
            InsertTarea.Columns.Add("CodEsta")
            InsertTarea.Columns.Add("DBServer")
            InsertTarea.Columns.Add("DBUser")
            InsertTarea.Columns.Add("DBPasword")

            Dim Drow As DataRow

            ' Single quotes are doubled so a code containing one stays a valid Select literal; A'B
            ' becomes 'A''B'.
            For Each row As DataRow In BASD_DT.Select("CodBas='" + CodBas_F.Replace("'", "''") + "'")

                Drow = InsertTarea.NewRow()
                Drow("DeesBD") = row("NameBD").ToString
                Drow("SoloComp") = SoloComp
                Drow("Ruta1") = Ruta1
                Drow("Ruta2") = Ruta2
                Drow("Ruta3") = Ruta3
                Drow("Ruta4") = Ruta4
                Drow("EsFTP") = EsFTP

                Drow("ServerFTP") = BAS_FTP.ServerFTP
                Drow("UserFTP") = BAS_FTP.UserFTP
                Drow("PassFTP") = BAS_FTP.PassFTP
                Drow("CarpetaFTP") = BAS_FTP.CarpetaFTP
                Drow("EliminaDias") = EliminaDias

                Drow("CodBas") = CodBas_F
                Drow("DesBas") = Descrip
                ' CodEsta stamps the task with this station, which is the value EjecutarRespaldos
                ' filters on when picking tasks to run.
                Drow("CodEsta") = Conex.Estacion
                Drow("DBServer") = DBServer
                Drow("DBUser") = DBUser
                Drow("DBPasword") = DBPasword

                InsertTarea.Rows.Add(Drow)
            Next
            BAS_TAREAS.InsertarTarea(InsertTarea)
        End If

    End Sub
    ''' <summary>
    ''' Stops T2 while tasks exist, then handles only rows of BASD_TA that belong to this station
    ''' and have Estatus "0", moving each to status 2, then to 4 on a backup error or through 3 to 1
    ''' once the copy, pruning and FTP steps finish. One Try wraps the whole loop, so an exception
    ''' in any task ends the run there: remaining tasks wait for a later run and the failing task
    ''' keeps whatever status was last written for it.
    ''' </summary>
    Public Sub EjecutarRespaldos()
        ' Counts tasks attempted, whether their backup failed or not; it decides whether the
        ' summary is logged and mailed.
        Dim TotalEjecutadas As Integer = 0

        Try

            If BASD_TA.Rows.Count > 0 Then

                ' Stopped before any work so no new tasks are queued while backups run; the
                ' completion handler starts it again.
                T2.Stop()

                For Each row As DataRow In BASD_TA.Rows

                    Dim EstacImp As String = row("CodEsta").ToString
                    Dim Estatus As String = row("Estatus").ToString

                    If EstacImp = Conex.Estacion And Estatus = "0" Then
                        TotalEjecutadas = TotalEjecutadas + 1

                        Dim CodTarea As String = row("CodTarea").ToString
                        Dim Ruta1_T As String = row("Ruta1").ToString
                        Dim Ruta2_T As String = row("Ruta2").ToString
                        Dim Ruta3_T As String = row("Ruta3").ToString
                        Dim Ruta4_T As String = row("Ruta4").ToString

                        Dim DeesBD_T As String = row("DeesBD").ToString
                        Dim ServerFTP_T As String = row("ServerFTP").ToString
                        Dim UserFTP_T As String = row("UserFTP").ToString
                        Dim PassFTP_T As String = row("PassFTP").ToString
                        Dim CarpetaFTP_T As String = row("CarpetaFTP").ToString
                        Dim SoloComp_T As String = row("SoloComp").ToString
                        Dim EliminaDias_T As String = row("EliminaDias").ToString
                        Dim EsFTP_T As String = row("EsFTP").ToString


                        Dim DBServer_T As String = row("DBServer").ToString
                        Dim DBUser_T As String = row("DBUser").ToString
                        Dim DBPasword_T As String = row("DBPasword").ToString

                        ' Conex.ConxSQL2 is shared and overwritten for every task, pointed at the
                        ' master catalog with that task's server, user and decrypted password, and
                        ' it is set before RespaldoDataBase is called.
                        Conex.ConxSQL2 = "Data Source=" + DBServer_T + "; initial catalog = master; user id =" + DBUser_T + "; password =" + Encriptacion.Desencriptar(DBPasword_T)

                        ' The name is the database name plus _dd_MM_yyyy_HH_mm and .bak, so two
                        ' tasks for the same database inside one minute share a name, and
                        ' GuardarArchivoEnRutas then leaves copies already present in the other
                        ' folders as they are.
                        Dim NombreArch_T As String = DeesBD_T + Format(Now, "_dd_MM_yyyy_HH_mm") + ".bak"

                        Utilitarios.LogStatusSync("**********Cargando datos de tarea para " + DeesBD_T + "**********")
                        ' Creating a folder that already exists does nothing, so this runs for
                        ' every task.
                        My.Computer.FileSystem.CreateDirectory(Ruta1_T)

                        'Cambiamos el estatus a Ejecutando
                        Utilitarios.LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTarea, 2))
                        Utilitarios.LogStatusSync("Iniciando respaldo en base de datos . . ." + vbCrLf + "Hora de evento: " + Format(Now(), "H:mm:ss"))

                        ' The reply is split on "|"; a first part of "Error" means the second part
                        ' is the message, which is logged and saved as the task comment.
                        Dim respuesta As String() = Split(BAS_TAREAS.RespaldoDataBase(DeesBD_T, Ruta1_T, NombreArch_T), "|")

                        If respuesta(0) = "Error" Then
                            Utilitarios.LogStatusSync(respuesta(1))
                            Utilitarios.LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTarea, 4))
                            BAS_TAREAS.CambiarComentTarea(CodTarea, Trim(respuesta(1)))
                        Else

                            Utilitarios.LogStatusSync("Respaldo Exitoso a: " + DeesBD_T)
                            Utilitarios.LogStatusSync(NombreArch_T + " Tamaño " + Utilitarios.ObtenerSizeArchivo(Ruta1_T + "\" + NombreArch_T, "KB"))
                            Utilitarios.LogStatusSync("Hora final de respaldo: " + Format(Now(), "H:mm:ss"))
                            Utilitarios.LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTarea, 3))
                            ' Copies are made before pruning, so the new files exist and each
                            ' target folder has been created when ManteniArchivoEnRutas lists
                            ' them; likewise the FTP upload comes before FTP pruning.
                            GuardarArchivoEnRutas(Ruta1_T, Ruta2_T, Ruta3_T, Ruta4_T, NombreArch_T, SoloComp_T)
                            ManteniArchivoEnRutas(Ruta1_T, Ruta2_T, Ruta3_T, Ruta4_T, EliminaDias_T)
                            GuardarArchivoEnFTP(EsFTP_T, ServerFTP_T, UserFTP_T, PassFTP_T, CarpetaFTP_T, Ruta1_T, NombreArch_T)
                            ManteniArchivoEnFTP(EsFTP_T, ServerFTP_T, UserFTP_T, PassFTP_T, CarpetaFTP_T, EliminaDias_T)
                            BAS_TAREAS.CambiarComentTarea(CodTarea, "Respaldo Exitoso a: " + DeesBD_T)
                            Utilitarios.LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTarea, 1))
                        End If

                    End If


                Next

                If TotalEjecutadas > 0 Then
                    Utilitarios.LogStatusSync("................Tarea completada................")
                    Utilitarios.GuardarLog()
                    ' TipoEmail "2" mails the saved log after a run that attempted at least one
                    ' task; "1" mails only when the run ends in the exception handler below.
                    If Email_Installer.DatEmail.TipoEmail = "2" Then
                        EnviarCorreoRespaldo(Utilitarios.RutaLog)
                    End If
                End If

            End If


        Catch ex As Exception

            Utilitarios.LogStatusSync("Error general ejecutando tarea" + vbCrLf + ex.Message)
            Utilitarios.GuardarLog()
            If Email_Installer.DatEmail.TipoEmail = "1" Then
                EnviarCorreoRespaldo(Utilitarios.RutaLog)
            End If


        End Try
    End Sub
    ''' <summary>
    ''' Compresses Ruta1\NombreArch_F into a .zip beside it, then copies to each non-empty extra
    ''' folder, creating that folder first. The .zip name replaces the last four characters, so
    ''' X.bak becomes X.zip. If a file to copy is absent from Ruta1, for example after a failed
    ''' compression, IO.File.Copy throws and the exception ends the run in EjecutarRespaldos.
    ''' </summary>
    Public Sub GuardarArchivoEnRutas(ByRef Ruta1_F As String, Ruta2_F As String, Ruta3_F As String, Ruta4_F As String, NombreArch_F As String, SoloComp_F As String)

        Dim NombreArchComp_F = Mid(NombreArch_F, 1, Len(NombreArch_F) - 4) + ".zip"

        Dim RutaBak As String = Ruta1_F + "\" + NombreArch_F
        Dim RutaComp As String = Ruta1_F + "\" + NombreArchComp_F

        'Comprimimos el archivo
        Utilitarios.LogStatusSync("Comprimiendo respaldo " + NombreArchComp_F + vbCrLf + "Hora de inicio: " + Format(Now(), "H:mm:ss"))
        Dim ResultadoComp As String = BAS_TAREAS.ComprimirArchivo(RutaBak, RutaComp)
        Utilitarios.LogStatusSync(ResultadoComp)

        ' With SoloComp "1" only the .zip is copied and the .bak is then removed from Ruta1, once compressed;
        ' otherwise both files are copied and both kept. Files already present at a destination
        ' are never overwritten.
        If SoloComp_F = "1" Then
            ' Validamos que la ruta2 no este vacia
            If Ruta2_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta2_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArchComp_F + " en: " + Ruta2_F)

                If Not IO.File.Exists(Ruta2_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta2_F + "\" + NombreArchComp_F)
                Else
                End If

            End If

            ' Validamos que la ruta3 no este vacia
            If Ruta3_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta3_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArchComp_F + " en: " + Ruta3_F)

                If Not IO.File.Exists(Ruta3_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta3_F + "\" + NombreArchComp_F)
                Else
                End If

            End If

            ' Validamos que la ruta4 no este vacia
            If Ruta4_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta4_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArchComp_F + " en: " + Ruta4_F)

                If Not IO.File.Exists(Ruta4_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta4_F + "\" + NombreArchComp_F)
                Else
                End If

            End If

            'Borramos el archivo bak generado
            If IO.File.Exists(RutaBak) And Not ResultadoComp.StartsWith("Error") Then
                IO.File.Delete(RutaBak)
            End If

        Else
            ' Validamos que la ruta2 no este vacia
            If Ruta2_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta2_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta2_F)

                If Not IO.File.Exists(Ruta2_F + "\" + NombreArch_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta2_F + "\" + NombreArch_F)
                Else
                End If
                If Not IO.File.Exists(Ruta2_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta2_F + "\" + NombreArchComp_F)
                Else
                End If

            End If

            ' Validamos que la ruta3 no este vacia
            If Ruta3_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta3_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta3_F)

                If Not IO.File.Exists(Ruta3_F + "\" + NombreArch_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta3_F + "\" + NombreArch_F)
                Else
                End If
                If Not IO.File.Exists(Ruta3_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta3_F + "\" + NombreArchComp_F)
                Else
                End If
            End If

            ' Validamos que la ruta4 no este vacia
            If Ruta4_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta4_F)
                Utilitarios.LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta4_F)

                If Not IO.File.Exists(Ruta4_F + "\" + NombreArch_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta4_F + "\" + NombreArch_F)
                Else
                End If

                If Not IO.File.Exists(Ruta4_F + "\" + NombreArchComp_F) Then
                    IO.File.Copy(Ruta1_F + "\" + NombreArchComp_F, Ruta4_F + "\" + NombreArchComp_F)
                Else
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' In each non-empty folder, top level only, deletes backup files whose last write is at least
    ''' CantDias_F days old, then does the same for .txt logs under LogTareas in the application
    ''' folder; CantDias_F of 0 or less skips everything. The caller passes text, converted to
    ''' Integer on the call, so an empty value throws there.
    ''' </summary>
    Public Sub ManteniArchivoEnRutas(ByRef Ruta1_F As String, Ruta2_F As String, Ruta3_F As String, Ruta4_F As String, CantDias_F As Integer)
        If CantDias_F > 0 Then
            Utilitarios.LogStatusSync("Ejecutando plan de mantenimiento de archivos locales")

            Dim FechaAct As DateTime = Now()

            If Ruta1_F <> "" Then
                For Each Archivo As String In My.Computer.FileSystem.GetFiles(Ruta1_F)
                    Dim FechaModif As DateTime = My.Computer.FileSystem.GetFileInfo(Archivo).LastWriteTime

                    ' DateDiff by day counts calendar-date boundaries crossed, not elapsed 24-hour
                    ' spans: a file written at 23:50 yesterday is 1 day old at 00:10 today, so
                    ' with CantDias_F 1 it is already deleted.
                    If CInt(DateDiff(DateInterval.Day, FechaModif, FechaAct)) >= CantDias_F Then
                        ' Archivo is a full path, so these Like patterns test the folder part too:
                        ' an underscore anywhere in the path, and ".zip" or ".bak" anywhere rather
                        ' than only as the extension.
                        If Archivo Like "*_*" And (Archivo Like "*.zip*" Or Archivo Like "*.bak*") Then
                            IO.File.Delete(Archivo)
                        End If

                    Else

                    End If
                Next
                Utilitarios.LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta1_F)
            End If

            ' GuardarArchivoEnRutas created Ruta2 to Ruta4 earlier for the same task; GetFiles
            ' throws on a folder that does not exist.
            If Ruta2_F <> "" Then
                For Each Archivo As String In My.Computer.FileSystem.GetFiles(Ruta2_F)
                    Dim FechaModif As DateTime = My.Computer.FileSystem.GetFileInfo(Archivo).LastWriteTime
                    If CInt(DateDiff(DateInterval.Day, FechaModif, FechaAct)) >= CantDias_F Then
                        If Archivo Like "*_*" And (Archivo Like "*.zip*" Or Archivo Like "*.bak*") Then
                            IO.File.Delete(Archivo)
                        End If
                    Else

                    End If
                Next
                Utilitarios.LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta2_F)
            End If

            If Ruta3_F <> "" Then
                For Each Archivo As String In My.Computer.FileSystem.GetFiles(Ruta3_F)
                    Dim FechaModif As DateTime = My.Computer.FileSystem.GetFileInfo(Archivo).LastWriteTime
                    If CInt(DateDiff(DateInterval.Day, FechaModif, FechaAct)) >= CantDias_F Then
                        If Archivo Like "*_*" And (Archivo Like "*.zip*" Or Archivo Like "*.bak*") Then
                            IO.File.Delete(Archivo)
                        End If
                    Else

                    End If
                Next
                Utilitarios.LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta3_F)
            End If

            If Ruta4_F <> "" Then
                For Each Archivo As String In My.Computer.FileSystem.GetFiles(Ruta4_F)
                    Dim FechaModif As DateTime = My.Computer.FileSystem.GetFileInfo(Archivo).LastWriteTime
                    If CInt(DateDiff(DateInterval.Day, FechaModif, FechaAct)) >= CantDias_F Then
                        If Archivo Like "*_*" And (Archivo Like "*.zip*" Or Archivo Like "*.bak*") Then
                            IO.File.Delete(Archivo)
                        End If
                    Else

                    End If
                Next
                Utilitarios.LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta4_F)
            End If


            ' Log pruning depends on Ruta1 being non-empty and uses the same day count; the folder
            ' is created first so GetFiles does not throw when it does not yet exist.
            If Ruta1_F <> "" Then

                Dim RutaLogs As String = My.Application.Info.DirectoryPath + "\LogTareas"
                My.Computer.FileSystem.CreateDirectory(RutaLogs)
                For Each Archivo As String In My.Computer.FileSystem.GetFiles(RutaLogs)
                    Dim FechaModif As DateTime = My.Computer.FileSystem.GetFileInfo(Archivo).LastWriteTime
                    If CInt(DateDiff(DateInterval.Day, FechaModif, FechaAct)) >= CantDias_F Then
                        If Archivo Like "*_*" And (Archivo Like "*.txt*") Then
                            IO.File.Delete(Archivo)
                        End If
                    Else

                    End If
                Next

                Utilitarios.LogStatusSync("Plan de mantenimiento ejecutado en: " + RutaLogs)
            End If

        End If

    End Sub
    ''' <summary>
    ''' When EsFTP_F is "1", uploads the .zip name built above from Ruta1, decrypting the stored FTP
    ''' password just for this call, and logs the text the upload returns.
    ''' </summary>
    Public Sub GuardarArchivoEnFTP(ByRef EsFTP_F As String, Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, Ruta1_F As String, NombreArch_F As String)

        Dim NombreArchComp_F = Mid(NombreArch_F, 1, Len(NombreArch_F) - 4) + ".zip"

        If EsFTP_F = "1" Then
            'Subimos el archivo bak a FTP
            Utilitarios.LogStatusSync("Guardando en FTP " + NombreArchComp_F + " en:" + vbCrLf + Server_F + "/" + CarpetaFTP_F + vbCrLf + "Hora de subida: " + Format(Now, "H:mm:ss"))
            Utilitarios.LogStatusSync(BAS_FTP.EnviarArchivoFTP(Server_F, User_F, Encriptacion.Desencriptar(Pass_F), CarpetaFTP_F, Ruta1_F, NombreArchComp_F))

        End If

    End Sub
    ''' <summary>
    ''' EsFTP_F is an Integer here, so the task's text value is converted on the call and compared
    ''' with "1" as a number; pruning runs only when FTP is on and CantDias_F is positive, and the
    ''' cut-off time passed on is taken when this method starts.
    ''' </summary>
    Public Sub ManteniArchivoEnFTP(ByRef EsFTP_F As Integer, Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, CantDias_F As Integer)
        If EsFTP_F = "1" AndAlso CantDias_F > 0 Then
            Utilitarios.LogStatusSync("Ejecutando plan de mantenimiento en FTP")
            Dim FechaAct As DateTime = Now()

            'Eliminamos los backup que cumplan con los dias caducados
            Utilitarios.LogStatusSync(BAS_FTP.EliminarArchivosFTP(EsFTP_F, Server_F, User_F, Encriptacion.Desencriptar(Pass_F), CarpetaFTP_F, CantDias_F, FechaAct))


        End If

    End Sub

    ''' <summary>
    ''' Returns "" without sending when any required mail setting is empty, the port is "0" or
    ''' TipoEmail is "0"; otherwise it sends the file at Ruta_Adjunto and returns the reply, or just
    ''' its message part when the reply starts with Error. Both callers in this class ignore the
    ''' returned text.
    ''' </summary>
    Public Function EnviarCorreoRespaldo(ByRef Ruta_Adjunto As String) As String
        Dim Resultado As String = ""

        If Email_Installer.DatEmail.IMailHost = "" Or Email_Installer.DatEmail.IMailPort = "0" Or Email_Installer.DatEmail.IMailUser = "" Or Email_Installer.DatEmail.IMailPwd = "" Or Email_Installer.DatEmail.IMailSender = "" Or Email_Installer.DatEmail.IMailDest1 = "" Then
            Resultado = ""
        Else

            If Email_Installer.DatEmail.TipoEmail <> "0" Then

                Dim respuesta As String() = Split(Email_Installer.Enviar_Correo(Ruta_Adjunto), "|")

                'Comprobamos si hubo algun error en el seteo de datos 
                If respuesta(0) = "Error" Then
                    Resultado = respuesta(1)
                Else
                    Resultado = respuesta(0)
                End If
            End If

        End If

        Return Resultado

    End Function

End Class
