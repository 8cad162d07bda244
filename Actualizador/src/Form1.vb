Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows
Imports System.Net
Imports System.Threading
Imports System.Data
Imports System.ComponentModel

''' <summary>
''' Runs one update pass when the form loads. It checks for a connection, finds the app's folder on
''' the FTP server and under Ruta_APP, compares their version numbers, and then either builds the
''' server version in a new folder or launches the local one. Actualizar needs NombreCarpetaFTP and
''' NombreCarpetaSOLDANEX to have filled DirWeb and DirLoc first.
''' </summary>
Public Class Form1

    Dim ex, ey As Integer
    Dim Arrastre As Boolean
    ''' <summary>
    ''' Last known height of Texto2. CentrarPanel grows the form by the difference from NHAjustado,
    ''' which starts at 18 and then follows NH after each resize.
    ''' </summary>
    Dim NH As Integer
    Dim NHAjustado As Integer = 18
    ''' <summary>
    ''' Serves as the process name to close, the prefix of server and local folder names, and the
    ''' name of the executable and the shortcut.
    ''' </summary>
    Dim Apps As String = "NORRENO"
    ''' <summary>
    ''' Must end with a backslash, because folder names are appended to it directly.
    ''' </summary>
    Dim Ruta_APP As String = "C:\SOLDANEX\"
    Dim NombreExe As String = "Installer_NORRENO.msi"
    ''' <summary>
    ''' Must end with a slash, because DirWeb and then file names are appended to build FTP paths.
    ''' </summary>
    Dim Servidor As String = "ftp://ftp.updates.example/NORRENO/"
    Dim Usuario As String = My.Settings.UsuarioFTP
    Dim Password As String = My.Settings.PasswordFTP
    Dim SizeFTP As Integer
    ''' <summary>
    ''' DirWeb and DirLoc are set by NombreCarpetaFTP and NombreCarpetaSOLDANEX. An empty value
    ''' means no matching folder was found.
    ''' </summary>
    Dim DirWeb As String
    ''' <summary>
    ''' LogAct collects every LogStatus message, one per line, until GuardarLog writes it out and
    ''' clears it.
    ''' </summary>
    Dim DirLoc, LogAct As String

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The worker only hands Actualizar back to the window thread, so the update runs from the
        ' message queue after this handler returns rather than inside it.
        Me.BackgroundWorker1.RunWorkerAsync()
    End Sub


    Private Sub Label1_Click(sender As Object, e As EventArgs)
        My.Computer.Audio.Play(My.Resources.Windows_Navigation_Start, AudioPlayMode.Background)

        ' Starting the worker while it is still busy would throw, hence the IsBusy check.
        If BackgroundWorker1.IsBusy <> True Then
            ' Start the asynchronous operation.
            BackgroundWorker1.WorkerSupportsCancellation = True
            BackgroundWorker1.RunWorkerAsync()
        End If

    End Sub

    ''' <summary>
    ''' Each step moves the bar up by 20 and logs its message. Errors from the folder checks or the
    ''' download are rethrown as ArgumentException, so the single Catch shows them in the panel.
    ''' When there is no connection, the local app is started without checking for updates.
    ''' </summary>
    Public Sub Actualizar()
        Try
            CheckForIllegalCrossThreadCalls = False
            CentrarPanel()
            Label1.Text = Apps
            ProgressBar1.Maximum = 100
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 20
            Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
            Texto1.Refresh()
            Texto2.Text = "Comprobando acceso a internet . . ."
            Texto2.Refresh()
            LogStatus(Texto2.Text)
            If ConexionInternet() Then
                ProgressBar1.Value = 40
                Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
                Texto1.Refresh()
                Texto2.Text = "Comprobando nombre de carpeta de FTP . . ."
                Texto2.Refresh()
                LogStatus(Texto2.Text)
                Dim MsjError As String = NombreCarpetaFTP()
                If MsjError = "" Then
                    ProgressBar1.Value = 60
                    Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
                    Texto1.Refresh()
                    Texto2.Text = "Comprobando nombre de carpeta local . . ."
                    Texto2.Refresh()
                    LogStatus(Texto2.Text)
                    MsjError = NombreCarpetaSOLDANEX()
                    If MsjError = "" Then
                        ProgressBar1.Value = 80
                        Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
                        Texto1.Refresh()
                        Texto2.Text = "Comprobando instalación de APP . . ."
                        Texto2.Refresh()
                        LogStatus(Texto2.Text)
                        ' Reached when either listing found no matching folder. The form then
                        ' stays open and shows both names.
                        If DirWeb <> "" And DirLoc <> "" Then
                            ' Example: server folder NORRENO_V_124 gives 124 and local
                            ' NORRENO_V_123 gives 123, so the update is offered. An equal or lower
                            ' server number launches the local build.
                            Dim VerEnServi As Integer = ExtraerNumerosCadena(DirWeb)
                            Dim VerLocal As Integer = ExtraerNumerosCadena(DirLoc)
                            Dim RutaWeb As String = Servidor & DirWeb & "/"
                            Dim RutaLoc As String = Ruta_APP & DirLoc & "\"
                            ' The new build goes into a sibling folder named after the server
                            ' folder, e.g. C:\SOLDANEX\NORRENO_V_124\. RutaLoc is the current
                            ' folder, which serves as the source of files that are not downloaded.
                            Dim RutaDesc As String = Ruta_APP & DirWeb & "\"
                            If VerEnServi > VerLocal Then
                                Beep()
                                If MsgBox("Existe una actualización de " & Apps & " V_" & VerEnServi & vbCrLf & " Quiere actualizar la aplicación?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    ' Running instances of the app are ended before the new build
                                    ' is assembled and started.
                                    CerrarEjecAct(Apps)
                                    Dim MsgErrDescg As String = CargarArchivos(RutaWeb, RutaLoc, RutaDesc)
                                    If MsgErrDescg = "" Then
                                        CrearAccesoD(RutaDesc)
                                        ' The log is saved into the new folder before the new
                                        ' executable starts and this form closes.
                                        GuardarLog(RutaDesc)
                                        Process.Start(RutaDesc & Apps & ".exe")
                                        Close()
                                    Else
                                        Throw New ArgumentException(MsgErrDescg)
                                    End If
                                Else
                                    Process.Start(RutaLocalApp())
                                    Close()
                                End If
                            Else
                                ProgressBar1.Value = 100
                                Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
                                Texto1.Refresh()
                                Texto2.Text = "No hay actualizaciones disponibles en este momento ! ! ! . . ."
                                Texto2.Refresh()
                                LogStatus(Texto2.Text)
                                Process.Start(RutaLocalApp())
                                Close()
                            End If
                        Else
                            ProgressBar1.Value = 100
                            Texto1.Text = ProgressBar1.Value.ToString & "% Completado"
                            Texto1.Refresh()
                            Texto2.Text = "Probemas con rutas de App . . ." & vbCrLf & "RutaWeb: " & DirWeb _
                            & vbCrLf & "RutaLoc: " & DirLoc
                            Texto2.Refresh()
                            LogStatus(Texto2.Text)
                        End If
                    Else
                        ' Carries the error text from NombreCarpetaSOLDANEX.
                        Throw New ArgumentException(MsjError)
                    End If
                Else
                    ' MsjError here holds the FTP listing error.
                    Throw New ArgumentException(MsjError)
                End If
            Else
                Process.Start(RutaLocalApp())
                Close()
            End If
        Catch ex As Exception
            Panel1.Visible = True
            Texto2.Text = ex.Message
            Texto2.Refresh()
            CentrarPanel()
            LogStatus(Texto2.Text)
        End Try

    End Sub
    ''' <summary>
    ''' Ends every process with the given name except this one. Errors are only shown and logged, so
    ''' the update continues even if a process cannot be ended.
    ''' </summary>
    Public Sub CerrarEjecAct(ByRef NombProces As String)
        Try
            Texto2.Refresh()
            Texto2.Text = "Cerrando ejecutables activos"
            LogStatus(Texto2.Text)
            Dim Procx As Process() = System.Diagnostics.Process.GetProcessesByName(NombProces)
            If Procx.Length > 0 Then
                Dim proceso As Process = Process.GetCurrentProcess()
                For Each ProceLoc As Process In Procx
                    If proceso.Id <> ProceLoc.Id Then
                        ProceLoc.Kill()
                    End If
                Next
                Texto2.Refresh()
                Texto2.Text = "Ejecutables cerrados"
                LogStatus(Texto2.Text)
            End If
        Catch ex As Exception
            Texto2.Refresh()
            Texto2.Text = "Error cerrando ejecutables . . ." & vbCrLf & ex.Message
            LogStatus(Texto2.Text)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the new version folder RutaDes from the FTP listing of RutaWeb, then copies the
    ''' subfolders of RutaLoc into it. It returns an empty string on success or the error text,
    ''' which Actualizar turns into an exception. The bar's range is switched to the file count
    ''' here.
    ''' </summary>
    Public Function CargarArchivos(ByRef RutaWeb As String, RutaLoc As String, RutaDes As String) As String
        Dim Respuesta As System.Net.FtpWebResponse
        Dim Lectura As StreamReader
        Dim ListaEstructura As List(Of String)
        Dim Texto As String
        Dim CantArchivos As Integer
        Try
            CentrarPanel()
            ' Rejects a destination whose normalised path lies outside Ruta_APP before anything is
            ' downloaded.
            If Not RutaDentroDe(Ruta_APP, RutaDes) Then
                Throw New IOException("Nombre de carpeta no válido: " & RutaDes)
            End If
            Dim Solicitud As FtpWebRequest = WebRequest.Create(RutaWeb)
            'Configuramos el request 
            Solicitud.Credentials = New NetworkCredential(Usuario, Password)
            Solicitud.Method = WebRequestMethods.Ftp.ListDirectory

            'Guardamos la información obtenida 
            Respuesta = Solicitud.GetResponse()
            Lectura = New IO.StreamReader(Respuesta.GetResponseStream())

            'Creamos la lista 
            ListaEstructura = New List(Of String)()

            'Añadimos los elementos hasta que sea nulo: 
            Texto = Lectura.ReadLine()
            ' Reading stops at the first empty line as well as at the end of the stream.
            Do Until String.IsNullOrEmpty(Texto)
                ListaEstructura.Add(Texto)
                Texto = Lectura.ReadLine()
            Loop

            Lectura.Close()

            CantArchivos = ListaEstructura.Count
            ProgressBar1.Maximum = CantArchivos
            ProgressBar1.Minimum = 0

            Using DescargaWEB As New WebClient

                DescargaWEB.Credentials = New NetworkCredential(Usuario, Password)
                For i As Integer = 0 To ListaEstructura.Count - 1
                    Texto1.Refresh()
                    ' Example: with 4 entries the text reads 25, 50, 75 and 100 percent.
                    Texto1.Text = Format(100 / CantArchivos * (i + 1), "##0.##") & " % . . ."
                    ProgressBar1.Refresh()
                    ProgressBar1.Value = i + 1   'Actualiza valores de la barra de progreso
                    ' Trailing dots are trimmed, so the . and .. entries become empty and are
                    ' skipped below.
                    Dim NombreDoc As String = ListaEstructura(i).TrimEnd(".")   'Extrae nombre de documento
                    If NombreDoc <> "" Then
                        Texto2.Text = "Actualizando  " & NombreDoc & "  Espere por favor . . ."
                        Texto2.Refresh()
                        LogStatus(Texto2.Text)
                        Dim RutaLoc_Arch As String = RutaLoc & NombreDoc
                        Dim RutaDesc_Arch As String = RutaDes & NombreDoc
                        ' A listed name that would resolve outside RutaDes, such as one containing
                        ' ..\, stops the whole download.
                        If Not RutaDentroDe(RutaDes, RutaDesc_Arch) Then
                            Throw New IOException("Nombre de archivo no válido: " & NombreDoc)
                        End If
                        Dim RutaWeb_Arch As String = RutaWeb & NombreDoc
                        Dim ArchiverApps As String = Apps & ".exe"
                        Dim ArchiverApps_conf As String = Apps & ".exe.config"
                        Dim ArchiverApps_Act As String = "Actualizador.exe"
                        Dim ArchiverApps_conf_Act As String = "Actualizador.exe.config"
                        ' The app and updater executables and their config files always come from
                        ' the server. Any other file already present in the current version folder
                        ' is copied locally instead of downloaded.
                        If File.Exists(RutaLoc_Arch) And NombreDoc <> ArchiverApps And NombreDoc <> ArchiverApps_conf And NombreDoc <> ArchiverApps_Act And NombreDoc <> ArchiverApps_conf_Act Then
                            My.Computer.FileSystem.CopyFile(RutaLoc_Arch, RutaDesc_Arch)
                        Else
                            ' The destination folder is made here, before the download writes into
                            ' it.
                            My.Computer.FileSystem.CreateDirectory(RutaDes)
                            DescargaWEB.DownloadFile(RutaWeb_Arch, RutaDesc_Arch)
                        End If
                    End If
                Next

                'Copiamos las carpetas ya que la descarga automática sólo era de los archivos
                For Each foundDir As String In My.Computer.FileSystem.GetDirectories(RutaLoc, FileIO.SearchOption.SearchTopLevelOnly, "*.*")

                    ' Only the top-level folders of the current version are copied, each with its
                    ' contents. None of them are fetched from the server.
                    Dim NombreCarpeta As String = Path.GetFileName(foundDir)
                    Texto2.Refresh()
                    Texto2.Text = "Actualizando  " & NombreCarpeta & "  Espere por favor . . ."
                    LogStatus(Texto2.Text)
                    My.Computer.FileSystem.CopyDirectory(foundDir, RutaDes & "\" & NombreCarpeta)
                Next

                Texto2.Refresh()
                Texto2.Text = "Descarga completada . . ."
                LogStatus(Texto2.Text)
            End Using
            Return ""
        Catch ex As Exception
            Return "Error descargando archivos" & vbCrLf & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Both paths are made absolute and the base gets a trailing separator, so a base of
    ''' C:\SOLDANEX cannot match C:\SOLDANEXOLD\x. The comparison ignores case.
    ''' </summary>
    Private Function RutaDentroDe(ByVal Base As String, ByVal Ruta As String) As Boolean
        Dim BaseCompleta As String = Path.GetFullPath(Base)
        If Not BaseCompleta.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            BaseCompleta &= Path.DirectorySeparatorChar.ToString()
        End If
        Return Path.GetFullPath(Ruta).StartsWith(BaseCompleta, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Lists the server root and keeps the first name that starts with Apps, e.g. NORRENO_V_124, in
    ''' DirWeb. DirWeb stays empty when no name matches. Returns an empty string or the error text.
    ''' </summary>
    Private Function NombreCarpetaFTP() As String
        Try

            Dim dt As DataTable = New DataTable()

            dt.Columns.Add("Nombre")

            Dim Solicitud As FtpWebRequest = WebRequest.Create(Servidor)
            'Configuramos el request 
            Solicitud.Credentials = New NetworkCredential(Usuario, Password)
            Solicitud.Method = WebRequestMethods.Ftp.ListDirectory

            'Guardamos la información obtenida 
            Dim Respuesta As FtpWebResponse = Solicitud.GetResponse()
            Dim Lectura As New IO.StreamReader(Respuesta.GetResponseStream())

            'Creamos la lista 
            Dim ListaEstructura As List(Of String) = New List(Of String)()

            'Añadimos los elementos hasta que sea nulo: 
            Dim Texto As String = Lectura.ReadLine()
            Do Until String.IsNullOrEmpty(Texto)
                ListaEstructura.Add(Texto)
                dt.Rows.Add(Texto)
                Texto = Lectura.ReadLine()
            Loop
            Lectura.Close()
            Respuesta.Close()
            DirWeb = ""
            For Each row As DataRow In dt.Rows
                Dim Nombre As String = row.Item("Nombre").ToString
                If Nombre Like Apps & "*" Then
                    DirWeb = Nombre
                    Exit For
                End If
            Next

            Return ""
        Catch ex As Exception
            Return "Error consultando carpeta FTP " & vbCrLf & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Rescans the local folders so DirLoc is current. Returns an empty string when that scan
    ''' fails.
    ''' </summary>
    Private Function RutaLocalApp() As String
        Dim RutaApps As String = ""
        If NombreCarpetaSOLDANEX() = "" Then
            RutaApps = Ruta_APP & DirLoc & "\" & Apps & ".exe"
        End If
        Return RutaApps
    End Function
    ''' <summary>
    ''' Keeps the last folder under Ruta_APP whose name contains Apps followed by _V_, in the order
    ''' GetDirectories returns them. An empty DirLoc with an empty return value means no folder
    ''' matched.
    ''' </summary>
    Private Function NombreCarpetaSOLDANEX() As String
        Try
            DirLoc = ""

            For Each foundDir As String In My.Computer.FileSystem.GetDirectories(Ruta_APP, FileIO.SearchOption.SearchTopLevelOnly, "*" & Apps & "_V_*")
                DirLoc = Path.GetFileName(foundDir)
            Next

            Return ""

        Catch ex As Exception
            Return "Error consultando carpeta local " & vbCrLf & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Joins every digit in the string and keeps the first three, which the return converts to
    ''' Integer: NORRENO_V_1245 gives 124. With no digits, the empty string cannot be converted and
    ''' the call throws.
    ''' </summary>
    Public Function ExtraerNumerosCadena(ByRef Cadena As String) As Integer
        Dim NumDoc As String = ""
        For i As Integer = 0 To Cadena.Length - 1
            Dim Caracter As String = Cadena(i)
            If Caracter <> "" Then
                If IsNumeric(Caracter) Then
                    NumDoc = NumDoc & Caracter
                End If
            End If
        Next
        Return Mid(NumDoc, 1, 3)
    End Function

    ''' <summary>
    ''' Replaces the shared desktop shortcut with one on the current user's desktop that points at
    ''' the new executable. It uses the WScript.Shell COM object through late binding. Actualizar
    ''' does not check the returned message, so a failure here does not stop the launch.
    ''' </summary>
    Function CrearAccesoD(ByRef RutaDes As String) As String
        Try
            Dim Ubi As String = "C:\Users\Public\Desktop\" & Apps & ".lnk"
            If File.Exists(Ubi) Then
                Kill(Ubi)
            End If

            Texto2.Refresh()
            Texto2.Text = "Creando accesos directos..."
            LogStatus(Texto2.Text)
            Dim UserName As String = Environment.UserName
            Dim DirecAccesoD As String = "C:\Users\" & UserName & "\Desktop\" & Apps & ".lnk"
            Dim objShell As Object = CreateObject("WScript.Shell")
            Dim objShortCut As Object = objShell.CreateShortcut(DirecAccesoD)
            ' The ,0 suffix selects the first icon in the executable.
            objShortCut.IconLocation = RutaDes & Apps & ".exe,0"
            objShortCut.TargetPath = RutaDes & Apps & ".exe"
            objShortCut.WindowStyle = 1
            objShortCut.Description = Apps
            objShortCut.Save()
            Texto2.Refresh()
            Texto2.Text = "Accesos directo creado con exito . . ."
            LogStatus(Texto2.Text)
            Return ""
        Catch ex As Exception
            Return "Error creando acceso directo . . ." & vbCrLf & ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when a request to a public web page gets a response. Any exception,
    ''' including an HTTP error status, counts as no connection.
    ''' </summary>
    Public Function ConexionInternet() As Boolean
        Dim checkWebRequest As System.Net.WebRequest
        Dim checkWebResponse As System.Net.WebResponse

        checkWebRequest = System.Net.WebRequest.Create(New Uri("https://www.google.com/"))

        Try

            checkWebResponse = checkWebRequest.GetResponse()

            checkWebResponse.Close()

            checkWebRequest = Nothing

            Return True

        Catch Exception As Exception
            checkWebRequest = Nothing

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Skips the update and starts the local build directly.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Process.Start(RutaLocalApp())
        Close()
    End Sub


    ''' <summary>
    ''' Texto2 grows with longer messages, so the form and the panel are resized by the same amount.
    ''' </summary>
    Private Sub Texto2_SizeChanged(sender As Object, e As EventArgs) Handles Texto2.SizeChanged
        NH = Texto2.Size.Height
        CentrarPanel()
    End Sub
    ''' <summary>
    ''' Adds the height change of Texto2 since the last call to both the form and the panel, then
    ''' centres the panel vertically. Example: when NH goes from 18 to 44, both grow by 26. If this
    ''' runs before Texto2_SizeChanged has set NH, NH is still 0 and the first call subtracts 18.
    ''' </summary>
    Public Sub CentrarPanel()
        Dim AnchoForm As Integer = Me.Size.Width
        Dim AltoForm As Integer = Me.Size.Height
        Dim AnchoPanel As Integer = Panel1.Size.Width
        Dim AltoPanel As Integer = Panel1.Size.Height
        Dim Incremento As Integer = NH - NHAjustado
        NHAjustado = NH
        Me.Size = New Size(AnchoForm, AltoForm + Incremento)
        Panel1.Size = New Size(AnchoPanel, AltoPanel + Incremento)
        Panel1.Top = (Me.Height - Panel1.Height) / 2
    End Sub
    ''' <summary>
    ''' Empty messages are not logged.
    ''' </summary>
    Public Sub LogStatus(ByRef Cadena_F As String)
        If Cadena_F <> "" Then
            LogAct = LogAct & Cadena_F & vbCrLf
        End If

    End Sub
    ''' <summary>
    ''' Writes the collected log to LogAactualizacion.txt in RutDest, replacing any file already
    ''' there, and then clears it. Nothing is written when the log is empty.
    ''' </summary>
    Public Sub GuardarLog(ByRef RutDest As String)
        If LogAct <> "" Then
            Dim NombArch As String = "LogAactualizacion.txt"
            Dim Ruta As String = RutDest & NombArch
            Dim wrt As New StreamWriter(Ruta) 'busco la ruta
            wrt.Write(LogAct) 'escribo el archivo
            wrt.Flush()
            wrt.Close()
            LogAct = ""
        End If
    End Sub

    ''' <summary>
    ''' EndInvoke blocks this worker thread until Actualizar finishes on the window thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' The update shows its progress and asks in the window's controls, so it runs on the window's thread
        ' (BeginInvoke: Mono may not yet see that this is another thread while the window loads).
        Me.EndInvoke(Me.BeginInvoke(New MethodInvoker(AddressOf Me.Actualizar)))
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

    End Sub

End Class
