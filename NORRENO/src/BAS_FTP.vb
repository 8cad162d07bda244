' Stores FTP connection details per code in the BASFTP table and talks to FTP servers through
' FtpWebRequest. MostrarDatosFTP and GuardarFTP read and upsert BASFTP over the shared cnn and
' cmd. ConectarFTP checks that a folder exists at the server root and lists its contents into a
' ListBox. The two upload functions send one local file into that folder, either whole or in
' chunks, and EliminarArchivosFTP deletes files in that folder older than a given number of days.
' FTP requests here use TimeOut_FTP, and failures surface as message boxes or returned text rather
' than exceptions.
Imports System.Net
Imports System.IO
Imports System.Data.SqlClient

Module BAS_FTP

    Public DTABLE_FTP As New DataTable
    ''' <summary>
    ''' The value is in milliseconds, the unit FtpWebRequest.Timeout takes, and it is applied to the
    ''' FTP requests in this module.
    ''' </summary>
    Public TimeOut_FTP As Integer = 7200000 '2hora
    Public CarpGuardarFTP As String
    Public ServerFTP, UserFTP, PassFTP As String
    Public CarpetaFTP As String

    Public Sub CrearTablaFTP()

        Conexion1()

        ' Creates BASFTP only when OBJECT_ID finds no such table, so the call can be repeated.
        ' CodBas is the primary key, so each code has at most one FTP row.
        Dim SQL As String = "USE NORRENO
                 IF OBJECT_ID (N'dbo.BASFTP', N'U') IS NULL
                 BEGIN
                 CREATE TABLE BASFTP(
				 CodBas   VARCHAR(15) PRIMARY KEY NOT NULL,
				 Servidor VARCHAR(60),
				 Usuario  VARCHAR(60),
                 Pass     VARCHAR(60),
                 Carpeta  VARCHAR(60))
				 END;"

        Dim CMD As New SqlClient.SqlCommand(SQL, cnn)

        Try

            CMD.ExecuteNonQuery()
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error al Crear Tabla de FTP", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns the BASFTP row for one code, a table with no rows when none exists, or Nothing after
    ''' showing an error. A Nothing code is replaced before binding so the parameter has a value.
    ''' </summary>
    Public Function MostrarDatosFTP(ByRef CodBas_F As String) As DataTable

        Try
            'UNA CONEXION POR EXCEPCION YA QUE VA SER LLAMADA POR AUTOEnviarFTP
            Conexion1()
            cmd = New SqlCommand("USE NORRENO
                                  SELECT * FROM BASFTP WHERE CodBas=@CodBas")
            cmd.Parameters.AddWithValue("@CodBas", If(CodBas_F, ""))
            cmd.Connection = cnn
            ' ExecuteNonQuery returns -1 for this SELECT, which VB reads as True, so the fill runs
            ' whenever no exception is raised.
            If cmd.ExecuteNonQuery() Then

                Using DT As New DataTable
                    Using SqlDA As New SqlDataAdapter(cmd)
                        SqlDA.Fill(DT)
                        Return DT
                    End Using
                End Using
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar FTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Upserts DT_F's rows into BASFTP, all under the key CodBas_F. Because every row merges into
    ''' that one key, with several rows the last row's values are the ones kept.
    ''' </summary>
    Public Sub GuardarFTP(ByRef CodBas_F As String, DT_F As DataTable)
        If DT_F Is Nothing Then
            Exit Sub
        End If
        If DT_F.Rows.Count <= 0 Then
            Exit Sub
        End If

        Conexion1()

        Dim SQL As String = "USE NORRENO
                 MERGE BASFTP A
                 USING (SELECT @CodBas AS CodBas) AS B ON B.CodBas = A.CodBas
                 WHEN MATCHED THEN
                 UPDATE SET Servidor=@Servidor,Usuario=@Usuario,Pass=@Pass,Carpeta=@Carpeta
                 WHEN NOT MATCHED THEN
                 INSERT (CodBas,Servidor,Usuario,Pass,Carpeta) VALUES (@CodBas,@Servidor,@Usuario,@Pass,@Carpeta);"
        Dim cms As New SqlClient.SqlCommand(SQL, cnn)

        Try
            For n As Integer = 0 To DT_F.Rows.Count - 1
                Dim dr As DataRow = DT_F.Rows(n)
                cms.Parameters.Clear()
                cms.Parameters.AddWithValue("@CodBas", CodBas_F)
                ' DT_F's source columns are Server, User, Pass and Carpeta, mapped here to
                ' BASFTP's Servidor, Usuario, Pass and Carpeta.
                cms.Parameters.AddWithValue("@Servidor", dr("Server").ToString())
                cms.Parameters.AddWithValue("@Usuario", dr("User").ToString())
                cms.Parameters.AddWithValue("@Pass", dr("Pass").ToString())
                cms.Parameters.AddWithValue("@Carpeta", dr("Carpeta").ToString())
                cms.ExecuteNonQuery()
            Next
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error al guardar BASFTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns True and fills ListBox with the folder's entries when Carpeta_FTP appears in the
    ''' server root listing. Otherwise it clears ListBox, shows the error and returns False. Two
    ''' requests are prepared: the first lists the root to find the folder, and the second lists the
    ''' folder itself and is sent only after the folder is found.
    ''' </summary>
    Public Function ConectarFTP(Server_FTP As String, User_FTP As String, Pass_FTP As String, Carpeta_FTP As String, ListBox As ListBox) As Boolean
        '-----------------------------------------------------------------------------------------------
        Try
            Dim Carp As Integer = 0 'ya existe la carpeta?
            'Conexion
            Dim CompServer2 As String = Trim(Server_FTP.TrimEnd("/"))
            Dim CarpFinal2 As String = Trim(Carpeta_FTP.TrimEnd("/"))
            Dim Compuesto2 As String = CompServer2 + "/" + CarpFinal2
            Dim pbUser2 As String = Trim(User_FTP)
            Dim pbPassword2 As String = Trim(Pass_FTP)

            Dim SRequest1 As FtpWebRequest = DirectCast(WebRequest.Create(CompServer2), FtpWebRequest)
            Dim SRequest2 As FtpWebRequest = DirectCast(WebRequest.Create(Compuesto2), FtpWebRequest)

            Dim Credentials2 As New NetworkCredential(pbUser2, pbPassword2)
            SRequest1.Credentials = Credentials2
            SRequest2.Credentials = Credentials2

            SRequest1.KeepAlive = False
            SRequest2.KeepAlive = False
            SRequest1.Timeout = TimeOut_FTP
            SRequest2.Timeout = TimeOut_FTP
            SRequest1.AuthenticationLevel = Security.AuthenticationLevel.MutualAuthRequested
            SRequest2.AuthenticationLevel = Security.AuthenticationLevel.MutualAuthRequested

            SRequest1.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            SRequest2.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            SRequest1.Proxy = Nothing
            SRequest2.Proxy = Nothing

            '----------------------------------------------------------------------
            'Verificacion de carpeta
            'Instanciamos y Creamos la respuesta del servidor
            Dim Response1 As FtpWebResponse = DirectCast(SRequest1.GetResponse(), FtpWebResponse)

            'Obtenemos en un data stream el listado de archivos y carpetas
            Dim Reader1 As New StreamReader(Response1.GetResponseStream())

            'Recorremos linea a linea
            'buscamos si existe la carpeta suministrada "Carpeta_FTP"
            ' por cada linea de archivo/carpeta
            While Reader1.Peek <> -1
                Dim alin As String = Reader1.ReadLine
                ' Each listing line is split on spaces and the last field is taken as the name, so
                ' a line ending in 10:00 backup.bak yields backup.bak. The folder matches only
                ' when its whole name equals that last field, so a name containing a space, or a
                ' nested path such as a/b, never matches.
                Dim Campos() As String = alin.Split(Chr(32))
                Dim Archivo As String = Campos(Campos.GetUpperBound(0))
                Select Case Archivo 'Lista de archivos somos capaces de añadir condiciones para buscar tipos determinados
                    Case Is = "."

                    Case Is = ".."

                    Case Is = CarpFinal2
                        Carp = 1
                        Exit While

                End Select
            End While

            Response1.Close()
            ' Carp is still 0 here when the loop ended without a match, so control falls through
            ' to the exception below.
            If Carp = 1 Then

                'Conectamos a carpeta enviada como parametro
                'Instanciamos y Creamos la respuesta del servidor
                Dim Response2 As FtpWebResponse = DirectCast(SRequest2.GetResponse(), FtpWebResponse)

                'Obtenemos en un data stream el listado de archivos y carpetas
                Dim Reader2 As New StreamReader(Response2.GetResponseStream())
                ' The old items are removed only after the folder listing has opened, so a failure
                ' opening it goes to the Catch with ListBox unchanged.
                ListBox.Items.Clear()
                'Recorremos linea a linea
                ' por cada linea de archivo/carpeta
                While Reader2.Peek <> -1
                    Dim alin As String = Reader2.ReadLine
                    Dim Campos() As String = alin.Split(Chr(32))
                    Dim Archivo As String = Campos(Campos.GetUpperBound(0))
                    Select Case Archivo 'Lista de archivos somos capaces de añadir condiciones para buscar tipos determinados
                        Case Is = "."

                        Case Is = ".."

                        Case Else
                            ListBox.Items.Add(Archivo)
                    End Select
                End While
                Response2.Close()
                Return True
            End If
            ListBox.Items.Clear()

            ' Thrown only to reach the Catch, which shows the message and returns False like any
            ' other connection error.
            Throw New ArgumentException("Carpeta no existente en esta conexión")
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Uploads Ruta1_F\NombreArch_F to Server_F/CarpetaFTP_F/NombreArch_F in a single write and
    ''' returns a status text with the finishing time. On any error it returns error text containing
    ''' the exception message instead of throwing, so callers must read the text to learn the
    ''' outcome.
    ''' </summary>
    Function EnviarArchivoFTP(ByRef Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, Ruta1_F As String, NombreArch_F As String) As String

        Try
            ' ServicePointManager is static, so setting TLS 1.2 here affects every later request
            ' in the application, not only this one.
            Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            ' When ConexionInternet returns False, the exception skips all FTP work and the Catch
            ' turns it into the error text.
            If Not ConexionInternet() Then
                Throw New ArgumentException("Sin Internet para ejecutar esta acción ! ! !")
            End If
            Dim ArchServerFTP As String = Server_F + "/" + CarpetaFTP_F + "/" + NombreArch_F
            Dim TCPClient As New System.Net.Sockets.TcpClient

            Dim Request As System.Net.FtpWebRequest = DirectCast(System.Net.WebRequest.Create(ArchServerFTP), System.Net.FtpWebRequest)


            Request.Proxy = Nothing

            Request.Credentials = New NetworkCredential(User_F, Pass_F)

            Request.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            Request.Timeout = TimeOut_FTP
            ' The whole file is read into memory before sending, so memory use grows with file
            ' size. EnviarArchivoFTPPorBloques streams the file instead.
            Dim Contents() As Byte = System.IO.File.ReadAllBytes(Ruta1_F + "\" + NombreArch_F)

            Using ReqStream As System.IO.Stream = Request.GetRequestStream()
                ReqStream.Write(Contents, 0, Contents.Length)
                ReqStream.Close()
            End Using
            ' The time is formatted H:mm:ss, a 24-hour clock with no leading zero on the hour.
            Return "FTP " + ArchServerFTP + " enviado con exito" + vbCrLf + "Hora fin de subida: " + Format(Now, "H:mm:ss")
        Catch ex As Exception
            Return "Error enviando FTP" + vbCrLf + ex.Message + vbCrLf + "Hora de exepción: " + Format(Now, "H:mm:ss")
        End Try

    End Function

    ''' <summary>
    ''' Builds the same URI and returns the same texts as EnviarArchivoFTP, but copies the file to
    ''' the request stream chunk by chunk. It also sets passive mode, binary transfer and keep-alive
    ''' explicitly.
    ''' </summary>
    Function EnviarArchivoFTPPorBloques(ByRef Server_F As String, User_F As String, Pass_F As String, CarpetaFTP_F As String, Ruta1_F As String, NombreArch_F As String) As String

        Try
            Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            If Not ConexionInternet() Then
                Throw New ArgumentException("Sin Internet para ejecutar esta acción ! ! !")
            End If
            Dim ArchServerFTP As String = Server_F + "/" + CarpetaFTP_F + "/" + NombreArch_F

            Dim Request As System.Net.FtpWebRequest = DirectCast(System.Net.WebRequest.Create(ArchServerFTP), System.Net.FtpWebRequest)
            Request.Method = WebRequestMethods.Ftp.UploadFile
            Request.Credentials = New NetworkCredential(User_F, Pass_F)
            Request.UsePassive = True
            Request.UseBinary = True
            Request.KeepAlive = True
            Request.Timeout = TimeOut_FTP
            ' 2000 * 3000 = 6,000,000. VB array bounds are inclusive, so the buffer below holds
            ' 6,000,001 bytes.
            Dim bufferLength As Integer = 2000 * 3000

            Using Stream = Request.GetRequestStream
                Using fs As FileStream = File.OpenRead(Ruta1_F + "\" + NombreArch_F)
                    Dim buffer(bufferLength) As Byte
                    Dim contentLen As Integer
                    ' Read returns how many bytes it filled, at most the buffer length, and that
                    ' many are written. The loop stops after a read returns 0, which writes zero
                    ' bytes once.
                    Do
                        contentLen = fs.Read(buffer, 0, buffer.Length)
                        Stream.Write(buffer, 0, contentLen)
                    Loop While contentLen <> 0
                    fs.Flush()
                    fs.Close()
                End Using
                Stream.Close()
            End Using
            Return "FTP " + ArchServerFTP + " enviado con exito" + vbCrLf + "Hora fin de subida: " + Format(Now, "H:mm:ss")
        Catch ex As Exception
            Return "Error enviando FTP" + vbCrLf + ex.Message + vbCrLf + "Hora de exepción: " + Format(Now, "H:mm:ss")
        End Try

    End Function
    'EliminaFTP
    Function EliminarArchivosFTP(EsFTP As Integer, Server_FTP As String, User_FTP As String, Pass_FTP As String, Carpeta_FTP As String, DiasElim_F As Integer, Fecha_F As Date) As String
        ' Deletes files in Server_FTP/Carpeta_FTP whose server modification date is at least
        ' DiasElim_F days before Fecha_F, but only when DiasElim_F > 0 and EsFTP = 1; otherwise no
        ' FTP request is made. It returns a completion message, or error text on the first
        ' failure, and files deleted before that failure stay deleted.
        Try


            Dim mensaje As String
            If Not ConexionInternet() Then
                Throw New ArgumentException("Sin Internet para ejecutar esta acción ! ! !")
            End If

            'SOLO FTP
            mensaje = ""

            If DiasElim_F > 0 And EsFTP = 1 Then

                'Instanciamos y Creamos la respuesta del servidor
                'Delete de archivos
                'Conectamos a carpeta enviada como parametro
                'Instanciamos y Creamos la respuesta del servidor
                'CONSTRUCCION DE RUTAS DE CONEXION----------------------------------------------------
                Dim CompServer2 As String = Trim(Server_FTP.TrimEnd("/"))
                Dim CarpFinal2 As String = Trim(Carpeta_FTP.TrimEnd("/"))
                Dim Compuesto2 As String = CompServer2 + "/" + CarpFinal2
                Dim pbUser2 As String = Trim(User_FTP)
                Dim pbPassword2 As String = Trim(Pass_FTP)

                'OBTENIENDO TODOS LOS ARCHIVOS DEL FTP & URI  ---------------------------------------------
                Dim SRequest2 As FtpWebRequest = DirectCast(WebRequest.Create(Compuesto2), FtpWebRequest)
                'Credenciales
                Dim Credentials2 As New NetworkCredential(pbUser2, pbPassword2)
                SRequest2.Credentials = Credentials2
                SRequest2.KeepAlive = False
                SRequest2.AuthenticationLevel = Security.AuthenticationLevel.MutualAuthRequested
                SRequest2.Method = WebRequestMethods.Ftp.ListDirectoryDetails
                SRequest2.Proxy = Nothing
                SRequest2.Timeout = TimeOut_FTP

                Dim Response2 As FtpWebResponse = DirectCast(SRequest2.GetResponse(), FtpWebResponse)
                Dim Reader2 As New StreamReader(Response2.GetResponseStream())
                While Reader2.Peek <> -1
                    Dim alin As String = Reader2.ReadLine
                    Dim Campos() As String = alin.Split(Chr(32)) ' split the line where find blank chr(32)
                    Dim Archivo As String = Campos(Campos.GetUpperBound(0)) ' choose the last column only archivos

                    ' Every entry other than . and .. is treated as a file: its timestamp is
                    ' fetched with GetDateTimestamp, and a separate DeleteFile request is sent
                    ' when it is old enough.
                    Select Case Archivo
                        Case Is = "."

                        Case Is = ".."

                        Case Else
                            Dim request As FtpWebRequest = DirectCast(WebRequest.Create(Compuesto2 & "/" & Archivo), FtpWebRequest)
                            'Obteniendo modified file
                            request.Credentials = Credentials2
                            request.AuthenticationLevel = Security.AuthenticationLevel.MutualAuthRequested
                            request.Method = WebRequestMethods.Ftp.GetDateTimestamp
                            request.Proxy = Nothing
                            request.Timeout = TimeOut_FTP
                            Dim Response As FtpWebResponse = DirectCast(request.GetResponse(), FtpWebResponse)
                            ' The check below uses DateDiff with DateInterval.Day, which counts
                            ' day boundaries crossed and ignores time of day. A file modified 7
                            ' calendar days before Fecha_F gives 7, so it is deleted when
                            ' DiasElim_F is 7 but kept when it is 8. A file modified late on the
                            ' previous day gives 1.
                            Dim ModifiedDate As DateTime = Response.LastModified
                            'Eliminando archivos
                            If CInt(DateDiff(DateInterval.Day, ModifiedDate, Fecha_F)) >= DiasElim_F Then
                                Dim Sremove As FtpWebRequest = DirectCast(WebRequest.Create(Compuesto2 & "/" & Archivo), FtpWebRequest)

                                Sremove.Timeout = TimeOut_FTP
                                Sremove.Credentials = Credentials2
                                Sremove.AuthenticationLevel = Security.AuthenticationLevel.MutualAuthRequested
                                Sremove.Method = WebRequestMethods.Ftp.DeleteFile

                                Dim ResponseS As FtpWebResponse = CType(Sremove.GetResponse(), FtpWebResponse)
                                ResponseS.Close()
                            End If
                            ' The timestamp response is closed for each entry, whether or not the
                            ' file was deleted.
                            Response.Close()
                    End Select
                End While
                Response2.Close()

                'TERMINO ELIMINACION------------------------------------------------------------------------------------------------_>

                mensaje = "Plan de mantenimiento ejecutado en: " + Compuesto2

            End If


            Return mensaje
        Catch ex As Exception
            ' The note about spaces matches the last-field name parsing, which reduces a name with
            ' spaces to its final word. The timestamp or delete request then names a file that is
            ' not on the server.
            Return "Error de plan de mantenimiento FTP" + vbCrLf + ex.Message + vbCrLf + "Nota: Los nombres de archivos no pueden contener espacios . . . "
        End Try

    End Function

End Module
