' Main window of a tool that backs up SQL databases. The left grid lists stored backup
' configurations and the right grid lists backup tasks. Load checks an expiry date and a version
' status before it enables anything, Timer1 reloads the task grid every fifth second, and Timer2
' keeps the clock label current. Button7 copies each selected configuration into form fields, and
' CrearTarea reads those fields, so the fields must be filled first. A manual run goes from
' Button4 to BackgroundWorker2 to EjecutarRespaldosManual, which backs up the database, compresses
' and copies the file, optionally uploads it by FTP, prunes old files and logs every step.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports MySql.Data
Imports MySql.Data.MySqlClient

Public Class Form1
    ''' <summary>
    ''' Cursor offset inside MenuStrip1 taken at MouseDown; with Arrastre it lets the window be
    ''' dragged by its menu strip.
    ''' </summary>
    Private ex, ey As Integer
    Private Arrastre As Boolean
    ''' <summary>
    ''' T counts Timer1 ticks; it goes back to 0 at each reload and at the end of a manual run.
    ''' </summary>
    Dim T, M As Integer
    Private Dia, Hora As String
    ''' <summary>
    ''' ConF_DT holds the configurations bound to DataBas; BASD_DT holds database rows keyed by
    ''' CodBas, which CrearTarea filters.
    ''' </summary>
    Private ConF_DT As DataTable = New DataTable
    Private BASD_DT As DataTable = New DataTable
    Private EsLunes, EsMartes, EsMiercoles, EsJueves, EsViernes, EsSabado, EsDomingo As Integer
    ''' <summary>
    ''' SoloComp, EsFTP and EliminaDias are filled per selected row by Button7_Click and then read
    ''' by CrearTarea.
    ''' </summary>
    Private EsTiempo, EsDiario, CadaMin, EsFTP, SoloComp, EliminaDias As Integer
    ''' <summary>
    ''' Ruta1 is the folder the backup is written to, and Ruta2 to Ruta4 receive copies; these
    ''' fields and Descrip are filled by Button7_Click for CrearTarea.
    ''' </summary>
    Private Ruta1, Ruta2, Ruta3, Ruta4, HoraT, Descrip As String
    ''' <summary>
    ''' DBPasword keeps the password as stored in the configuration grid; it is only decrypted when
    ''' a connection string is built.
    ''' </summary>
    Private DBServer, DBUser, DBPasword As String
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Formato regional implementado para la salida del calendario y horario con punto
        Configuracion_Regional_Personalizado()
        ' Turns off the HTTP 100-Continue handshake for requests that go through
        ' ServicePointManager in this process.
        System.Net.ServicePointManager.Expect100Continue = False
        ' Lets the BackgroundWorker2 thread write to RichTextBox1, the buttons and the progress
        ' bar directly; timer and grid updates still go through Invoke.
        CheckForIllegalCrossThreadCalls = False
        IdVersion = "1.0.6"
        'validar vencimiento de version
        Dim VencVersion As Date = My.Settings.FechaVenc
        'Eliminar directorios de versiones anteriores
        Eliminar_Directorios_Versiones_Ant()
        'Intervalos de tiempos en Timers
        Timer2.Start()
        Timer2.Interval = 1000
        ' Timer1 gets its interval here but only starts once the version check lets the window
        ' load its data.
        Timer1.Interval = 1000
        'Insertar columna para mostrar imagen en el grid
        InsertarColumnImagen_DGV(MultiData)
        'Propiedades en el inicio
        RichTextBox1.Visible = False
        Panel3.Visible = False
        'lista para el vencimiento de la version
        Dim FechaAct As Date = Now.Date
        ' Counts the days from today to the expiry date, plus one. If the expiry is today,
        ' DateDiff gives 0 and DifV is 1, so the app still runs; if it was yesterday, DifV is 0
        ' and the window closes.
        Dim DifV As Integer = DateDiff(DateInterval.Day, FechaAct, VencVersion, FirstDayOfWeek.Sunday) + 1
        'Crear directorios si no existen
        CrearDirectorios()
        'Cargar dll para conexiones
        CadConexDLL()

        'Validando vencimiento de la version
        If DifV <= 0 Then
            ' Closing inside Load ends the form before any data is loaded.
            MsgBox("Esta versión esta vencida contacte a su canal para actualizarla!!", MsgBoxStyle.Information)
            Me.Close()
        Else
            'Validando si ya se conecto
            If My.Settings.ConxSQL = Nothing Then
                ' With no stored connection, the welcome dialog runs, the menus and buttons are
                ' locked, and CargarConexionInicial asks for a connection.
                Bienvenida.ShowDialog()
                Bienvenida.Close()

                Bloquear()
                'Cargar cuadros de texto
                CargarConexionInicial()
            Else
                'Iniciando actualización de la versión
                Dim Resp As String() = Split(Conex.ActualizarVersion(), "|")

                ' Resp(0) is the part of ActualizarVersion's result before the first "|"; "ERROR"
                ' carries its message in Resp(1). "Sup" closes the window and "NO" starts
                ' normally.
                Select Case Resp(0)
                    Case "ERROR"
                        MsgBox(Resp(1), MsgBoxStyle.Information)

                        ' BotonPres is cleared first, so any non-empty value after the dialog can
                        ' only come from Form10; if it stays empty, the window closes.
                        BotonPres = ""
                        Form10.ShowDialog()
                        Form10.Close()

                        If BotonPres = "" Then
                            Me.Close()
                        End If

                    Case "SI"
                        Dim Resul As MsgBoxResult = MsgBox("Se ha detectado una versión inferior a la actual" & vbCr & "¿Desea actualizar a la nueva versión " & Conex.IdVersion & "?", vbQuestion + vbYesNo)

                        If Resul = MsgBoxResult.Yes Then
                            BotonPres = ""
                            Form10.ShowDialog()
                            Form10.Close()

                            If BotonPres = "" Then
                                Me.Close()
                            Else
                                ' Same start-up as the "NO" case: version label, Timer1, both
                                ' grids and the service state in Label5.
                                Label1.Text = "Backup automaticos SQL Versión " + Conex.IdVersion
                                Timer1.Start()
                                Timer1.Interval = 1000

                                CargarDataBas()
                                CargarDataTareas()
                                Estadoserv(Label5)
                            End If
                        Else
                            Me.Close()
                        End If
                    Case "Sup"
                        Me.Close()

                    Case "NO"
                        Label1.Text = "Backup automaticos SQL Versión " + Conex.IdVersion
                        Timer1.Start()
                        Timer1.Interval = 1000

                        CargarDataBas()
                        CargarDataTareas()
                        Estadoserv(Label5)

                End Select

            End If
        End If

    End Sub
    'Tiempo para refrescar el grid de la derecha
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Runs once a second. Ticks 1 to 4 only count, and tick 5 reloads the task grid and resets
        ' T, so the reload happens every five seconds.
        T = T + 1
        Dim CodTareaSel As String = ""

        If T = 5 Then
            If MultiData.Rows.Count > 0 Then
                ' The selected task code is kept because rebinding DataSource resets the current
                ' row; PosicionarFilaDG_1 selects that task again after the reload.
                Dim Rowx As DataGridViewRow = MultiData.CurrentRow
                If Rowx IsNot Nothing Then CodTareaSel = Rowx.Cells("CodTarea").FormattedValue
            End If

            CargarDataTareas()
            If CodTareaSel <> "" Then PosicionarFilaDG_1("CodTarea", CodTareaSel, MultiData)

            T = 0
        End If
    End Sub

    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        ' Clock label: long date plus 24-hour time.
        Label2.Text = Now.ToLongDateString & "  " & Format(Now, "HH:mm")
    End Sub

    ''' <summary>
    ''' Form2 sets My.Settings.ConxSQL. Only a non-empty value afterwards unlocks the window and
    ''' loads data; a cancelled dialog leaves everything locked.
    ''' </summary>
    Public Sub CargarConexionInicial()
        Form2.ShowDialog()
        Form2.Close()
        If My.Settings.ConxSQL <> "" Then
            'Iniciando carga de las bases de datos y sus tareas
            Desbloquear()
            CargarDataBas()
            CargarDataTareas()
            Estadoserv(Label5)
        End If
    End Sub

    ''' <summary>
    ''' Disables the service and email menus and passes False to ApagPrendButton for this form;
    ''' Desbloquear undoes it with True.
    ''' </summary>
    Sub Bloquear()
        ServicioWindowsToolStripMenuItem.Enabled = False
        EmailToolStripMenuItem.Enabled = False
        ApagPrendButton(Me, False)
    End Sub

    Sub Desbloquear()
        ServicioWindowsToolStripMenuItem.Enabled = True
        EmailToolStripMenuItem.Enabled = True
        ApagPrendButton(Me, True)
    End Sub

    ''' <summary>
    ''' Binds only the configuration table to DataBas. The route, FTP and credential columns stay in
    ''' the grid but are hidden, so Button3_Click and Button7_Click can still read them from the
    ''' cells.
    ''' </summary>
    Sub CargarDataBas()
        ConF_DT = BAS_CONFIG.MostrarBASCONF()
        BASD_DT = BasesDatos.MostrarDatosBD()

        DataBas.DataSource = ConF_DT
        DataBas.Columns("CodBas").HeaderText = "Codigo"
        DataBas.Columns("Descrip").HeaderText = "Descripción"


        For Each columnx As DataGridViewColumn In DataBas.Columns
            If columnx.Name = "CodBas" Or columnx.Name = "Descrip" Then
                columnx.Visible = True
            Else
                columnx.Visible = False
            End If
        Next

        DataBas.Columns("CodBas").Width = 60
        DataBas.Columns("Descrip").Width = 210

    End Sub


    Sub CargarDataTareas()
        Try
            ' Rebinding the source throws away cell values such as the Stat images, which is why
            ' ActStyleDataG runs after every load.
            MultiData.DataSource = BAS_TAREAS.MostrarBASTAREAS()

            MultiData.ColumnHeadersDefaultCellStyle.BackColor = Color.Azure
            MultiData.ColumnHeadersDefaultCellStyle.ForeColor = Color.FromArgb(0, 0, 64)

            MultiData.Columns("CodTarea").HeaderText = "Tarea"
            MultiData.Columns("DeesBD").HeaderText = "Base de datos"
            MultiData.Columns("DBServer").HeaderText = "Server"
            MultiData.Columns("FechaC").HeaderText = "Fecha"
            MultiData.Columns("Ruta1").HeaderText = "Ruta 1"
            MultiData.Columns("Ruta2").HeaderText = "Ruta 2"
            MultiData.Columns("Ruta3").HeaderText = "Ruta 3"
            MultiData.Columns("Ruta4").HeaderText = "Ruta 4"
            MultiData.Columns("EsFTP").HeaderText = "EsFTP"
            MultiData.Columns("Estatus").HeaderText = "Status"

            For Each columGrid As DataGridViewColumn In MultiData.Columns

                Select Case columGrid.Name
                    ' Stat is the image column added at Load by InsertarColumnImagen_DGV, and it
                    ' has no bound data.
                    Case "CodTarea", "DeesBD", "DBServer", "FechaC", "Ruta1", "Ruta2", "Ruta3", "Ruta4", "EsFTP", "Estatus", "Stat"
                        columGrid.Visible = True
                    Case Else
                        columGrid.Visible = False
                End Select

            Next

            MultiData.Columns("CodTarea").Width = 40
            MultiData.Columns("DeesBD").Width = 200
            MultiData.Columns("DBServer").Width = 120
            MultiData.Columns("FechaC").Width = 120
            MultiData.Columns("Ruta1").Width = 300
            MultiData.Columns("Ruta2").Width = 300
            MultiData.Columns("Ruta3").Width = 300
            MultiData.Columns("Ruta4").Width = 300
            MultiData.Columns("EsFTP").Width = 50
            MultiData.Columns("Estatus").Width = 50

            ActStyleDataG(MultiData)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar grid de tareas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps each row's Estatus code to an icon in Stat. Going by EjecutarRespaldosManual, 2 is
    ''' waiting, 3 is in process, 1 is executed and 4 is error. Any other value leaves the cell
    ''' unchanged.
    ''' </summary>
    Sub ActStyleDataG(ByVal DataGrid As DataGridView)
        Dim Estatus As String

        If DataGrid.Rows.Count > 0 Then

            For Each Rowx As DataGridViewRow In MultiData.Rows
                Estatus = Rowx.Cells("Estatus").FormattedValue
                If Estatus = "0" Then
                    Rowx.Cells("Stat").Value = My.Resources.backup_40x40
                ElseIf Estatus = "1" Then
                    Rowx.Cells("Stat").Value = My.Resources.CheckP
                ElseIf Estatus = "2" Then
                    Rowx.Cells("Stat").Value = My.Resources.Cargando_40x40
                ElseIf Estatus = "3" Then
                    Rowx.Cells("Stat").Value = My.Resources.Bak1_40x40
                ElseIf Estatus = "4" Then
                    Rowx.Cells("Stat").Value = My.Resources.XP
                End If

            Next

        End If

    End Sub

    Private Sub MultiData_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles MultiData.CellFormatting
        ' Applied on every formatting event, so every cell of the task grid draws at 7 points
        ' whatever the grid's default font is.
        e.CellStyle.Font = New Font(e.CellStyle.Font.Name, 7, FontStyle.Regular)
        e.CellStyle.ForeColor = Color.FromArgb(64, 64, 64)
    End Sub

    Private Sub DataBas_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataBas.CellFormatting
        e.CellStyle.Font = New Font(e.CellStyle.Font.Name, 6.5, FontStyle.Regular)
    End Sub


    ''' <summary>
    ''' Clears CodBas and ConxSQL2 so Form5 opens as a new configuration. Timer1 is stopped so the
    ''' task grid does not reload behind the modal dialog.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        CodBas = ""
        ConxSQL2 = ""

        Timer1.Stop()
        Form5.ShowDialog()
        Form5.Close()
        CargarDataBas()
        Timer1.Start()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If DataBas.Rows.Count > 0 Then
            ' Takes the code from the current row; the configuration is deleted only after a Yes
            ' answer.
            CodBas = DataBas.CurrentRow.Cells("CodBas").FormattedValue
            Beep()
            If MsgBox("Esta seguro de eliminar esta configuración?", vbQuestion + vbYesNo) = vbYes Then
                BAS_CONFIG.BorrarConfig(CodBas)
                CargarDataBas()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Edits the current configuration. It passes Form5 a connection string built from the row's
    ''' server, user and decrypted password, or an empty one when no server is stored.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If DataBas.Rows.Count > 0 Then
            Timer1.Stop()
            Dim RowX As DataGridViewRow = DataBas.CurrentRow
            CodBas = RowX.Cells("CodBas").FormattedValue

            If RowX.Cells("DBServer").FormattedValue = "" Then
                ConxSQL2 = ""
            Else
                ' For server S and user U the string reads "Data Source=S; initial catalog =
                ' master; user id =U; password =" followed by the decrypted password.
                ConxSQL2 = "Data Source=" + RowX.Cells("DBServer").FormattedValue + "; " +
                           "initial catalog = master; user id =" + RowX.Cells("DBUser").FormattedValue + "; " +
                           "password =" + Encriptacion.Desencriptar(RowX.Cells("DBPasword").FormattedValue)

            End If

            Form5.ShowDialog()
            Form5.Close()
            Timer1.Start()
            CargarDataBas()
        End If
    End Sub
    'Realizar tareas en modo manual
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' IsBusy allows only one manual run at a time; a second click only shows a message.
        If BackgroundWorker2.IsBusy = False Then
            BackgroundWorker2.WorkerSupportsCancellation = True
            BackgroundWorker2.RunWorkerAsync()
            ' EjecutarRespaldosManual stops Timer1 again, through Invoke, once it starts a run.
            Timer1.Start()
        Else
            MsgBox("Ya se esta ejecutando una acción espere por favor ! ! !", vbInformation)
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If MultiData.Rows.Count > 0 Then
            BotonPres = ""
            Form9.ShowDialog()
            Form9.Close()

            If BotonPres = "Seleccion" Then

                ' The loop runs on the window's thread, so no Timer1 reload can rebind the grid
                ' partway through it.
                For y As Integer = 0 To MultiData.SelectedRows.Count - 1
                    Dim RowX As DataGridViewRow = MultiData.SelectedRows(y)
                    Dim CodTareaX As String = RowX.Cells("CodTarea").FormattedValue
                    BAS_TAREAS.BorrarTarea(CodTareaX)
                Next

                CargarDataTareas()

            ElseIf BotonPres = "Todo" Then

                For y As Integer = 0 To MultiData.Rows.Count - 1
                    Dim RowX As DataGridViewRow = MultiData.Rows(y)
                    Dim CodTareaX As String = RowX.Cells("CodTarea").FormattedValue
                    BAS_TAREAS.BorrarTarea(CodTareaX)
                Next

                CargarDataTareas()

            End If

            ' Cleared so a later dialog starts with no value left over.
            BotonPres = ""

        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Me.WindowState = FormWindowState.Minimized

    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If DataBas.Rows.Count > 0 Then
            If MsgBox("Esta seguro de crear nueva tarea de respaldos?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbYes Then

                ' Each selected configuration gets its own CrearTarea call. The fields below are
                ' overwritten for every row, so each call sees only that row's values.
                For y As Integer = 0 To DataBas.SelectedRows.Count - 1
                    Dim RowX As DataGridViewRow = DataBas.SelectedRows(y)

                    CodBas = RowX.Cells("CodBas").FormattedValue
                    Descrip = RowX.Cells("Descrip").FormattedValue

                    SoloComp = RowX.Cells("SoloComp").FormattedValue
                    Ruta1 = RowX.Cells("Ruta1").FormattedValue
                    Ruta2 = RowX.Cells("Ruta2").FormattedValue
                    Ruta3 = RowX.Cells("Ruta3").FormattedValue
                    Ruta4 = RowX.Cells("Ruta4").FormattedValue

                    ' The cell text is converted implicitly to Integer for EliminaDias and EsFTP.
                    EliminaDias = RowX.Cells("EliminaDias").FormattedValue
                    EsFTP = RowX.Cells("EsFTP").FormattedValue
                    ' The FTP values are put into BAS_FTP's shared properties, and CrearTarea
                    ' reads them back from there.
                    BAS_FTP.ServerFTP = RowX.Cells("ServerFTP").FormattedValue
                    BAS_FTP.UserFTP = RowX.Cells("UserFTP").FormattedValue
                    BAS_FTP.PassFTP = RowX.Cells("PassFTP").FormattedValue
                    BAS_FTP.CarpetaFTP = RowX.Cells("CarpetaFTP").FormattedValue

                    DBServer = RowX.Cells("DBServer").FormattedValue
                    DBUser = RowX.Cells("DBUser").FormattedValue
                    DBPasword = RowX.Cells("DBPasword").FormattedValue

                    CrearTarea(CodBas)
                Next
            End If
        End If
    End Sub

    Private Sub BtnCerrar_Click(sender As Object, e As EventArgs) Handles BtnCerrar.Click
        ' Text left in the log means a run was under way or its log was not saved yet, so a stop
        ' note is added and the file is written before the window closes.
        If RichTextBox1.Text <> "" Then
            LogStatusSync("******Proceso detenido por usuario******")
            GuardarLog()
        End If

        Me.Close()
    End Sub

    Private Sub ConexiónToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConexiónToolStripMenuItem.Click
        CargarConexionInicial()
    End Sub

    Private Sub EmailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EmailToolStripMenuItem.Click
        Form12.ShowDialog()
        Form12.Close()
    End Sub

    Private Sub ConfiguraciónToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfiguraciónToolStripMenuItem.Click
        Form7.ShowDialog()
        Form7.Close()
    End Sub

    Private Sub ServicioWindowsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServicioWindowsToolStripMenuItem.Click
        Form11.ShowDialog()
        Form11.Close()
        Estadoserv(Label5)
    End Sub

    Private Sub Texto3_Click(sender As Object, e As EventArgs) Handles Texto3.Click
        My.Computer.Audio.Play(My.Resources.Windows_Navigation_Start, AudioPlayMode.Background)
        System.Diagnostics.Process.Start("http://www.obremex.example/")
    End Sub

    ''' <summary>
    ''' Logs out. The version is reset only when a connection exists; then user, level, company and
    ''' connection settings are cleared and saved, so the next Load takes the first-run path.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        My.Computer.Audio.Play(My.Resources.Windows_Navigation_Start, AudioPlayMode.Background)

        If My.Settings.ConxSQL <> "" Then
            Conex.ResetVersion()
        End If


        My.Settings.CodUsua = ""
        My.Settings.CodNivl = ""
        My.Settings.EmpAct = ""
        My.Settings.ConxSQL = ""
        My.Settings.Save()
        Me.Close()

    End Sub

    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        ' Runs on the worker thread. Timer1 belongs to the window's thread, so it is restarted
        ' through Invoke.
        EjecutarRespaldosManual()
        Me.Invoke(New MethodInvoker(AddressOf Timer1.Start))
    End Sub

    ''' <summary>
    ''' Runs on the window's thread after DoWork ends, and restarts both timers and the controls the
    ''' run disabled.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        Timer1.Start()
        Timer2.Start()

        RichTextBox1.Visible = False
        Button2.Enabled = True
        Button3.Enabled = True
        Button5.Enabled = True

    End Sub

    Private Sub MenuStrip1_MouseDown(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseDown
        ex = e.X
        ey = e.Y
        Arrastre = True
    End Sub

    Private Sub MenuStrip1_MouseUp(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseUp
        Arrastre = False
    End Sub

    Private Sub MenuStrip1_MouseMove(sender As Object, e As MouseEventArgs) Handles MenuStrip1.MouseMove
        If Arrastre = True Then
            ' Moves the form so the point grabbed at MouseDown, offset ex and ey, stays under the
            ' cursor as it moves.
            Me.Location = Me.PointToScreen(New Point(MousePosition.X - Me.Location.X - ex, MousePosition.Y - Me.Location.Y - ey))
        End If
    End Sub


    ''' <summary>
    ''' Builds a table with one row for each database stored under CodBas_F, and each row carries
    ''' the same routes, FTP, retention and credentials from the form fields. InsertarTarea stores
    ''' the rows, then the grid is reloaded. An empty code does nothing.
    ''' </summary>
    Public Sub CrearTarea(ByRef CodBas_F As String)
        If CodBas_F <> "" Then
            Dim EnvioDatosDT As New DataTable
            Dim DatRow As DataRow

            EnvioDatosDT.Columns.Add("DeesBD")
            EnvioDatosDT.Columns.Add("SoloComp")
            EnvioDatosDT.Columns.Add("Ruta1")
            EnvioDatosDT.Columns.Add("Ruta2")
            EnvioDatosDT.Columns.Add("Ruta3")
            EnvioDatosDT.Columns.Add("Ruta4")
            EnvioDatosDT.Columns.Add("EsFTP")
            EnvioDatosDT.Columns.Add("ServerFTP")
            EnvioDatosDT.Columns.Add("UserFTP")
            EnvioDatosDT.Columns.Add("PassFTP")
            EnvioDatosDT.Columns.Add("CarpetaFTP")
            EnvioDatosDT.Columns.Add("EliminaDias")
            EnvioDatosDT.Columns.Add("CodBas")
            EnvioDatosDT.Columns.Add("DesBas")
            EnvioDatosDT.Columns.Add("CodEsta")

            EnvioDatosDT.Columns.Add("DBServer")
            EnvioDatosDT.Columns.Add("DBUser")
            EnvioDatosDT.Columns.Add("DBPasword")

            ' For example, a configuration with two databases in BASD_DT gives two task rows that
            ' differ only in DeesBD.
            For Each rowx As DataRow In BASD_DT.Select("CodBas='" + CodBas_F + "'")

                DatRow = EnvioDatosDT.NewRow

                DatRow("DeesBD") = rowx("NameBD").ToString
                DatRow("SoloComp") = SoloComp
                DatRow("Ruta1") = Ruta1
                DatRow("Ruta2") = Ruta2
                DatRow("Ruta3") = Ruta3
                DatRow("Ruta4") = Ruta4

                DatRow("EsFTP") = EsFTP
                DatRow("ServerFTP") = BAS_FTP.ServerFTP
                DatRow("UserFTP") = BAS_FTP.UserFTP
                DatRow("PassFTP") = BAS_FTP.PassFTP
                DatRow("CarpetaFTP") = BAS_FTP.CarpetaFTP

                DatRow("EliminaDias") = EliminaDias
                DatRow("CodBas") = CodBas_F
                DatRow("DesBas") = Descrip
                ' Ties the task to this station; EjecutarRespaldosManual runs only tasks whose
                ' CodEsta matches Conex.Estacion.
                DatRow("CodEsta") = Conex.Estacion

                DatRow("DBServer") = DBServer
                DatRow("DBUser") = DBUser
                DatRow("DBPasword") = DBPasword

                EnvioDatosDT.Rows.Add(DatRow)
            Next

            InsertarTarea(EnvioDatosDT)
            CargarDataTareas()
        End If

    End Sub

    ''' <summary>
    ''' With CantDias_F above 0, it goes through each non-empty route and deletes files whose last
    ''' write is at least CantDias_F whole days old. Such a file must also have "_" and either
    ''' ".zip" or ".bak" in its path. With 0 or less, nothing is deleted.
    ''' </summary>
    Public Sub ManteniArchivoEnRutas(ByRef Ruta1_F As String, Ruta2_F As String, Ruta3_F As String, Ruta4_F As String, CantDias_F As Integer)

        Dim FechaAct As Date
        If CantDias_F > 0 Then
            LogStatusSync("Ejecutando plan de mantenimiento de archivos locales")
            FechaAct = Now

            If Ruta1_F <> "" Then
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ruta1_F)
                    Dim FechaArchAct As Date = My.Computer.FileSystem.GetFileInfo(foundFile).LastWriteTime
                    ' With CantDias_F 7, a file last written 7 days ago gives DifDias 7 and is
                    ' deleted, while one written 6 days ago is kept.
                    Dim DifDias As Integer = DateDiff(DateInterval.Day, FechaArchAct, FechaAct, FirstDayOfWeek.Sunday)
                    ' Like is tested on the full path that GetFiles returns, so an underscore in a
                    ' folder name also satisfies "*_*".
                    If (DifDias >= CantDias_F) And (foundFile Like "*_*") And ((foundFile Like "*.zip*") Or (foundFile Like "*.bak*")) Then
                        File.Delete(foundFile)
                    End If

                Next
                LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta1_F)
            End If

            If Ruta2_F <> "" Then
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ruta2_F)
                    Dim FechaArchAct As Date = My.Computer.FileSystem.GetFileInfo(foundFile).LastWriteTime
                    Dim DifDias As Integer = DateDiff(DateInterval.Day, FechaArchAct, FechaAct, FirstDayOfWeek.Sunday)
                    If (DifDias >= CantDias_F) And (foundFile Like "*_*") And ((foundFile Like "*.zip*") Or (foundFile Like "*.bak*")) Then
                        File.Delete(foundFile)
                    End If

                Next
                LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta2_F)
            End If

            If Ruta3_F <> "" Then
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ruta3_F)
                    Dim FechaArchAct As Date = My.Computer.FileSystem.GetFileInfo(foundFile).LastWriteTime
                    Dim DifDias As Integer = DateDiff(DateInterval.Day, FechaArchAct, FechaAct, FirstDayOfWeek.Sunday)
                    If (DifDias >= CantDias_F) And (foundFile Like "*_*") And ((foundFile Like "*.zip*") Or (foundFile Like "*.bak*")) Then
                        File.Delete(foundFile)
                    End If

                Next
                LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta3_F)
            End If

            If Ruta4_F <> "" Then
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ruta4_F)
                    Dim FechaArchAct As Date = My.Computer.FileSystem.GetFileInfo(foundFile).LastWriteTime
                    Dim DifDias As Integer = DateDiff(DateInterval.Day, FechaArchAct, FechaAct, FirstDayOfWeek.Sunday)
                    If (DifDias >= CantDias_F) And (foundFile Like "*_*") And ((foundFile Like "*.zip*") Or (foundFile Like "*.bak*")) Then
                        File.Delete(foundFile)
                    End If

                Next
                LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta4_F)
            End If

            ' Old task logs are pruned only when Ruta1_F is set. GuardarLog names them
            ' "Ult_Tarea_…txt", which matches "*_*" and "*.txt*".
            If Ruta1_F <> "" Then
                Dim Ruta As String = Application.StartupPath & "\LogTareas"
                For Each foundFile As String In My.Computer.FileSystem.GetFiles(Ruta)
                    Dim FechaArchAct As Date = My.Computer.FileSystem.GetFileInfo(foundFile).LastWriteTime
                    Dim DifDias As Integer = DateDiff(DateInterval.Day, FechaArchAct, FechaAct, FirstDayOfWeek.Sunday)
                    If (DifDias >= CantDias_F) And (foundFile Like "*_*") And (foundFile Like "*.txt*") Then
                        File.Delete(foundFile)
                    End If

                Next
                LogStatusSync("Plan de mantenimiento ejecutado en: " + Ruta)
            End If
        End If

    End Sub

    Public Sub GuardarArchivoEnRutas(ByRef Ruta1_F As String, Ruta2_F As String, Ruta3_F As String, Ruta4_F As String, NombreArch_F As String, SoloComp_F As String)

        ' Drops the last four characters and adds ".zip", so "DB_x.bak" becomes "DB_x.zip". The
        ' name is assumed to end in a four-character extension.
        Dim NameZip As String = Mid(NombreArch_F, 1, Len(NombreArch_F) - 4) + ".zip"
        Dim RutaOrig As String = Ruta1_F + "\" + NombreArch_F
        Dim RutaOrig_zip As String = Ruta1_F + "\" + NameZip

        LogStatusSync("Comprimiendo respaldo " + NameZip + vbCrLf + _
                      "Hora de inicio: " + Format(Now, "H:mm:ss"))

        ' The compression result is logged, and the copies below assume the zip exists in
        ' Ruta1_F.
        Dim ResultadoComp As String = BAS_TAREAS.ComprimirArchivo(RutaOrig, RutaOrig_zip)
        LogStatusSync(ResultadoComp)

        ' With SoloComp "1" only the zip is copied, and the .bak is then removed from Ruta1_F once
        ' compressed.
        ' Otherwise both files are copied and the .bak stays.
        If SoloComp_F = "1" Then

            If Ruta2_F <> "" Then

                ' CreateDirectory does nothing if the folder already exists, so the copy always
                ' has a target.
                My.Computer.FileSystem.CreateDirectory(Ruta2_F)
                LogStatusSync("Guardando " + NameZip + " en: " + Ruta2_F)
                ' A file already in the target keeps its place. A second run in the same minute
                ' makes the same name, so the earlier copy stays.
                If Not File.Exists(Ruta2_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta2_F + "\" + NameZip)

            End If

            If Ruta3_F <> "" Then

                My.Computer.FileSystem.CreateDirectory(Ruta3_F)
                LogStatusSync("Guardando " + NameZip + " en: " + Ruta3_F)
                If Not File.Exists(Ruta3_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta3_F + "\" + NameZip)

            End If

            If Ruta4_F <> "" Then

                My.Computer.FileSystem.CreateDirectory(Ruta4_F)
                LogStatusSync("Guardando " + NameZip + " en: " + Ruta4_F)
                If Not File.Exists(Ruta4_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta4_F + "\" + NameZip)

            End If

            ' The .bak is kept whenever ComprimirArchivo's result text starts with "Error".
            If File.Exists(RutaOrig) And Not ResultadoComp.StartsWith("Error") Then File.Delete(RutaOrig)

        Else

            If Ruta2_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta2_F)
                LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta2_F)
                If Not File.Exists(Ruta2_F + "\" + NombreArch_F) Then File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta2_F + "\" + NombreArch_F)
                If Not File.Exists(Ruta2_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta2_F + "\" + NameZip)
            End If

            If Ruta3_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta3_F)
                LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta3_F)
                If Not File.Exists(Ruta3_F + "\" + NombreArch_F) Then File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta3_F + "\" + NombreArch_F)
                If Not File.Exists(Ruta3_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta3_F + "\" + NameZip)
            End If

            If Ruta4_F <> "" Then
                My.Computer.FileSystem.CreateDirectory(Ruta4_F)
                LogStatusSync("Guardando " + NombreArch_F + " en: " + Ruta4_F)
                If Not File.Exists(Ruta4_F + "\" + NombreArch_F) Then File.Copy(Ruta1_F + "\" + NombreArch_F, Ruta4_F + "\" + NombreArch_F)
                If Not File.Exists(Ruta4_F + "\" + NameZip) Then File.Copy(Ruta1_F + "\" + NameZip, Ruta4_F + "\" + NameZip)
            End If

        End If


    End Sub

    ''' <summary>
    ''' Uploads only the zip from Ruta1_F, and only when EsFTP_F is "1". The stored password is
    ''' decrypted just before the call, and the call's result text is logged.
    ''' </summary>
    Public Sub GuardarArchivoEnFTP(ByRef EsFTP_F As String, Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, Ruta1_F As String, NombreArch_F As String)

        Dim NameZip As String = Mid(NombreArch_F, 1, Len(NombreArch_F) - 4) + ".zip"

        If EsFTP_F = "1" Then
            LogStatusSync("Guardando en FTP " + NameZip + " en:" + vbCrLf + Server_F + "/" + CarpetaFTP_F + vbCrLf + _
                          "Hora de subida: " + Format(Now, "H:mm:ss"))
            LogStatusSync(BAS_FTP.EnviarArchivoFTP(Server_F, User_F, Encriptacion.Desencriptar(Pass_F), CarpetaFTP_F, Ruta1_F, NameZip))
        End If

    End Sub

    ''' <summary>
    ''' Runs only with FTP on and CantDias_F above 0; EsFTP_F is an Integer here, compared
    ''' implicitly with "1". The current time goes to EliminarArchivosFTP as the reference for file
    ''' age.
    ''' </summary>
    Public Sub ManteniArchivoEnFTP(ByRef EsFTP_F As Integer, Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, CantDias_F As Integer)
        Dim FechaAct As Date
        If EsFTP_F = "1" Then
            If CantDias_F > 0 Then

                LogStatusSync("Ejecutando plan de mantenimiento en FTP")
                FechaAct = Now
                LogStatusSync(BAS_FTP.EliminarArchivosFTP(EsFTP_F, Server_F, User_F, Encriptacion.Desencriptar(Pass_F), CarpetaFTP_F, CantDias_F, FechaAct))

            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds one line to the visible log and scrolls to its end; empty strings add nothing. It is
    ''' called straight from the worker thread, and Refresh repaints the box at once.
    ''' </summary>
    Public Sub LogStatusSync(ByRef Cadena_F As String)

        RichTextBox1.Refresh()

        If Cadena_F <> "" Then
            RichTextBox1.Text = RichTextBox1.Text + Cadena_F + vbCrLf

            RichTextBox1.SelectionStart = RichTextBox1.Text.Length

            RichTextBox1.ScrollToCaret()

        End If

        RichTextBox1.Refresh()

    End Sub

    ''' <summary>
    ''' Writes the whole log to LogTareas with a "dd-MM-yyyy_hh-mm-ss" timestamp, which uses a
    ''' 12-hour clock. It then clears the box so BtnCerrar_Click does not save the same log again.
    ''' An empty log writes nothing.
    ''' </summary>
    Public Sub GuardarLog()

        If RichTextBox1.Text <> "" Then
            Dim Ruta As String = Application.StartupPath & "\LogTareas\"
            Dim NombArchivo As String
            Dim RutaNombArchivo As String
            Dim sw As StreamWriter

            My.Computer.FileSystem.CreateDirectory(Ruta)
            NombArchivo = "Ult_Tarea_" + Format(Now, "dd-MM-yyyy_hh-mm-ss") + ".txt"

            RutaNombArchivo = Ruta + NombArchivo
            sw = New StreamWriter(RutaNombArchivo)
            sw.Write(RichTextBox1.Text)
            sw.Close()

            RichTextBox1.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Porc_F must be between 0 and 100 or setting ProgressBar1.Value throws. With Maximum 100 the
    ''' shown percentage equals Porc_F, so 60 shows "60% " before the message.
    ''' </summary>
    Public Sub CargarProgres(ByRef Cadena_F As String, Porc_F As Integer, Mostrar As Boolean)

        Panel3.Visible = Mostrar

        ProgressBar1.Maximum = 100
        ProgressBar1.Minimum = 0

        Dim Barra As String = ""
        Dim NumVal As Long = 0

        ProgressBar1.Value = Porc_F

        Texto2.Refresh()
        NumVal = Math.Round(ProgressBar1.Value * 100 / ProgressBar1.Maximum)

        Barra = NumVal & "% "

        Texto2.Text = Barra + Cadena_F
        Texto2.Refresh()


    End Sub

    ''' <summary>
    ''' Runs the current task of the task grid on the BackgroundWorker2 thread. Only a task that
    ''' belongs to this station and whose Estatus is not "1" is backed up; any other row still
    ''' reaches the common exit that saves the log, reloads the grid and unlocks the buttons.
    ''' </summary>
    Public Sub EjecutarRespaldosManual()

        Try

            If MultiData.Rows.Count > 0 Then

                ' The five-second reload in Timer1_Tick rebinds MultiData. Stopping it keeps RowX
                ' attached to the grid for the whole run, and it is restarted on every exit path
                ' below, each time on the window's thread that owns Timer1.
                Me.Invoke(New MethodInvoker(AddressOf Timer1.Stop))
                RichTextBox1.Visible = True
                Button2.Enabled = False
                Button3.Enabled = False
                Button5.Enabled = False
                Button7.Enabled = False

                Dim RowX As DataGridViewRow = MultiData.CurrentRow

                ' CodEsta and Estatus are compared as formatted cell text.
                Dim CodEsta As String = RowX.Cells("CodEsta").FormattedValue
                Dim Estatus As String = RowX.Cells("Estatus").FormattedValue

                If (CodEsta = Conex.Estacion) And (Estatus <> "1") Then

                    '----------------------------------Declarando variables locales---------------------------------------
                    Dim CodTareaL, Ruta1L, Ruta2L, Ruta3L, Ruta4L, DBL, ServerFTPL, UserFTPL, PassFTPL, CarpetaFTPL As String
                    Dim SoloCompL As String
                    Dim EliminaDiasL As String
                    Dim EsFTPL As String
                    Dim DBServerL, DBUserL, DBPaswordL As String
                    '-----------------------------------------------------------------------------------------------------
                    CodTareaL = RowX.Cells("CodTarea").FormattedValue

                    Ruta1L = RowX.Cells("Ruta1").FormattedValue
                    Ruta2L = RowX.Cells("Ruta2").FormattedValue
                    Ruta3L = RowX.Cells("Ruta3").FormattedValue
                    Ruta4L = RowX.Cells("Ruta4").FormattedValue
                    DBL = RowX.Cells("DeesBD").FormattedValue

                    ServerFTPL = RowX.Cells("ServerFTP").FormattedValue
                    UserFTPL = RowX.Cells("UserFTP").FormattedValue
                    PassFTPL = RowX.Cells("PassFTP").FormattedValue
                    CarpetaFTPL = RowX.Cells("CarpetaFTP").FormattedValue

                    SoloCompL = RowX.Cells("SoloComp").FormattedValue
                    EliminaDiasL = RowX.Cells("EliminaDias").FormattedValue
                    EsFTPL = RowX.Cells("EsFTP").FormattedValue

                    DBServerL = RowX.Cells("DBServer").FormattedValue
                    DBUserL = RowX.Cells("DBUser").FormattedValue
                    DBPaswordL = RowX.Cells("DBPasword").FormattedValue

                    ' ConxSQL2 is rebuilt on every run from the task's own server, user and
                    ' decrypted password, and always uses the master catalog.
                    ConxSQL2 = "Data Source=" + DBServerL + "; initial catalog = master; user id =" + DBUserL + "; password =" + Encriptacion.Desencriptar(DBPaswordL)

                    '----------------------------------------------------------------------------------------------------------
                    CargarProgres("Cargando datos de tarea", 10, True)
                    ' The name is the database plus the current date and time down to the minute,
                    ' such as "Ventas_dd_MM_yyyy_HH_mm.bak".
                    Dim NameFileFin As String = DBL + Format(Now, "_dd_MM_yyyy_HH_mm") + ".bak"

                    LogStatusSync("-----------------TAREA MANUAL-----------------")
                    LogStatusSync("**********Cargando datos de tarea para " + DBL + "**********")
                    ' Ruta1L is where the backup is written, so it is created before the backup
                    ' starts.
                    My.Computer.FileSystem.CreateDirectory(Ruta1L)
                    CargarProgres("Cambiando estatus", 20, True)
                    ' Each status is both stored and copied into the row cells, because the grid
                    ' is not reloaded until the run ends. The grid is set on the window's thread.
                    LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTareaL, 2)) 'En espera
                    Me.Invoke(New MethodInvoker(Sub()
                                                    RowX.Cells("Estatus").Value = 2
                                                    RowX.Cells("Stat").Value = My.Resources.Cargando_40x40
                                                    MultiData.Refresh()
                                                End Sub))

                    CargarProgres("Iniciando respaldo en base de datos", 30, True)
                    LogStatusSync("Iniciando respaldo en base de datos . . ." + vbCrLf +
                                  "Hora de evento: " + Format(Now, "H:mm:ss"))
                    Dim ResRespBD As String()
                    ' The result is split on "|". Only "Error" in the first part counts as
                    ' failure, and the message is then in the second part.
                    ResRespBD = Split(BAS_TAREAS.RespaldoDataBase(DBL, Ruta1L, NameFileFin), "|")

                    If ResRespBD(0) = "Error" Then
                        CargarProgres("Error en respaldo de base de datos", 40, True)
                        LogStatusSync(ResRespBD(1))
                        LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTareaL, 4)) 'Error
                        Me.Invoke(New MethodInvoker(Sub()
                                                        RowX.Cells("Estatus").Value = 4
                                                        RowX.Cells("Stat").Value = My.Resources.XP
                                                        MultiData.Refresh()
                                                    End Sub))
                        ' The trimmed error text is stored as the task's comment, so the reloaded
                        ' grid carries the failure reason.
                        BAS_TAREAS.CambiarComentTarea(CodTareaL, Trim(ResRespBD(1)))

                    Else
                        CargarProgres("Respaldo Exitoso", 40, True)
                        LogStatusSync("Respaldo Exitoso a: " + DBL)
                        ' The size is read from Ruta1L, where RespaldoDataBase wrote the file.
                        LogStatusSync(NameFileFin + " Tamaño " + ObtenerSizeArchivo(Ruta1L + "\" + NameFileFin, "KB"))
                        LogStatusSync("Hora final de respaldo: " + Format(Now, "H:mm:ss"))
                        LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTareaL, 3)) 'En proceso
                        Me.Invoke(New MethodInvoker(Sub()
                                                        RowX.Cells("Estatus").Value = 3
                                                        RowX.Cells("Stat").Value = My.Resources.Bak1_40x40
                                                        MultiData.Refresh()
                                                    End Sub))

                        'guardar archivo en rutas
                        CargarProgres("Guardando archivos locales", 50, True)
                        GuardarArchivoEnRutas(Ruta1L, Ruta2L, Ruta3L, Ruta4L, NameFileFin, SoloCompL)

                        'Mantenimiento a los archivos locales
                        CargarProgres("Mantenimiento de archivos locales", 60, True)
                        ' EliminaDiasL is converted implicitly to the Integer parameter; empty or
                        ' non-numeric text throws and ends in the Catch block.
                        ManteniArchivoEnRutas(Ruta1L, Ruta2L, Ruta3L, Ruta4L, EliminaDiasL)

                        'Guardar archivos en FTP
                        CargarProgres("Verificando FTP Espere por favor . . .", 60, True)
                        GuardarArchivoEnFTP(EsFTPL, ServerFTPL, UserFTPL, PassFTPL, CarpetaFTPL, Ruta1L, NameFileFin)

                        'Mantenimiento a los archivos en FTP
                        ManteniArchivoEnFTP(EsFTPL, ServerFTPL, UserFTPL, PassFTPL, CarpetaFTPL, CInt(EliminaDiasL))

                        BAS_TAREAS.CambiarComentTarea(CodTareaL, "Respaldo Exitoso a: " + DBL)

                        ' Status 1 is set only after copying, pruning and FTP have all returned
                        ' without an exception.
                        LogStatusSync(BAS_TAREAS.CambiarStatusTarea(CodTareaL, 1)) 'Ejecutado
                        Me.Invoke(New MethodInvoker(Sub()
                                                        RowX.Cells("Estatus").Value = 1
                                                        RowX.Cells("Stat").Value = My.Resources.CheckP
                                                        MultiData.Refresh()
                                                    End Sub))

                        LogStatusSync("................Tarea completada................")
                        CargarProgres("Tarea completada", 100, True)

                    End If

                End If

                ' Common exit, whether or not a backup ran. The task grid is reloaded through
                ' Invoke and T restarts at 0, so the next automatic reload comes five seconds
                ' after Timer1 restarts.
                GuardarLog()
                Me.Invoke(New MethodInvoker(AddressOf CargarDataTareas))
                RichTextBox1.Visible = False
                Button2.Enabled = True
                Button3.Enabled = True
                Button5.Enabled = True
                Button7.Enabled = True
                T = 0
                Me.Invoke(New MethodInvoker(AddressOf Timer1.Start))

                ' Hides Panel3 once the run has ended.
                CargarProgres("", 100, False)
            End If

        Catch ex As Exception
            ' Reports the exception and restores the same state as the normal exit. The task's
            ' stored status stays at the last value it was set to.
            MsgBox(ex.Message, vbCritical)
            LogStatusSync("Error general ejecutando tarea" + vbCrLf + ex.Message)
            GuardarLog()
            RichTextBox1.Visible = False
            Button2.Enabled = True
            Button3.Enabled = True
            Button5.Enabled = True
            Button7.Enabled = True
            T = 0
            Me.Invoke(New MethodInvoker(AddressOf Timer1.Start))
            CargarProgres("", 100, False)
        End Try

    End Sub

End Class
