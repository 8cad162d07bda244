Imports System.Net
Imports System.Net.Mail
Imports System.Text

''' <summary>
''' DatEmail is filled by MostrarConfEmail and read by Enviar_Correo, so the settings must be loaded
''' before a send.
''' </summary>
Module Email_Installer

    Public DatEmail As New DatosEmail

    ''' <summary>
    ''' RutaAdjunto is a "|"-separated list of file paths. Returns a success text, or "Error|" plus
    ''' the message on an SmtpException; any other exception reaches the caller.
    ''' </summary>
    Function Enviar_Correo(ByRef RutaAdjunto As String) As String

        System.Net.ServicePointManager.Expect100Continue = False

        Dim CadArchivos() As String = Split(RutaAdjunto, "|")

        Dim sAsunto As String = "Respaldo automatico NORRENO"

        Dim sEmailDestino1 As String = DatEmail.IMailDest1
        Dim sEmailDestino2 As String = DatEmail.IMailDest2
        Dim sEmailDestino3 As String = DatEmail.IMailDest3

        Dim sServidorUsuario As String = DatEmail.IMailUser
        Dim sServidorClave As String = DatEmail.IMailPwd
        Dim sServidorPuerto As String = DatEmail.IMailPort
        Dim sServidorHostName As String = DatEmail.IMailHost
        Dim sNombreRemitente As String = DatEmail.IMailSender
        Dim sMensaje As String = DatEmail.IMailBody

        Dim msg As New MailMessage
        Dim email As New SmtpClient

        Try

            'Aqui se configura el acceso a la cuenta de correo
            email.Credentials = New System.Net.NetworkCredential(sServidorUsuario, sServidorClave)

            'Aqui se configura el servidor y puerto
            email.Host = sServidorHostName
            ' CInt throws on non-numeric port text, and that exception is not caught here.
            email.Port = CInt(sServidorPuerto)

            ' SSL is on only when the host contains "smtp", in any case: "SMTP.example.com" uses
            ' SSL, "mail.example.com" does not.
            If LCase(sServidorHostName) Like "*smtp*" Then
                'aqui se utiliza un control de acceso seguro
                email.EnableSsl = True
            Else
                email.EnableSsl = False
            End If
            'Aqui se configura el remitente

            msg.From = New System.Net.Mail.MailAddress(sServidorUsuario, sNombreRemitente, System.Text.Encoding.UTF8)

            'Aquí se configura el destinatario

            If sEmailDestino1 <> "" Then
                ' Dest1 goes to To, Dest2 to CC and Dest3 to BCC; empty or Nothing values are
                ' skipped.
                msg.To.Add(sEmailDestino1)
            End If

            'Se pueden añadir tantos destinatarios como desees.

            If sEmailDestino2 <> "" Then
                msg.CC.Add(sEmailDestino2)
            End If

            If sEmailDestino3 <> "" Then
                msg.Bcc.Add(sEmailDestino3)
            End If

            'Adjuntar varios archivos
            If RutaAdjunto <> "" Then
                ' A missing attachment file throws outside the SmtpException handler.
                For i As Integer = 0 To CadArchivos.LongCount - 1
                    Dim att As New Attachment(CadArchivos(i))
                    msg.Attachments.Add(att)
                Next
            End If


            'Aqui se configura el contenido del mensaje

            msg.Subject = sAsunto
            msg.SubjectEncoding = System.Text.Encoding.UTF8

            msg.Body = sMensaje
            msg.BodyEncoding = System.Text.Encoding.UTF8

            'Aquí ponemos algunos detalles
            msg.Priority = System.Net.Mail.MailPriority.Normal
            msg.IsBodyHtml = False

            msg.DeliveryNotificationOptions = DeliveryNotificationOptions.OnFailure


            'Si llegamos aqui, todo ha ido bien y mandamos el mensaje
            email.Send(msg)

            ' Disposing the attachments releases the backup files so they can be moved or deleted
            ' afterwards.
            msg.Attachments.Dispose()

            Return "Email enviado con exito . . ."

        Catch ex As SmtpException
            msg.Attachments.Dispose()
            Return "Error" & "|" & "Error enviando correo" & vbNewLine & ex.Message
        Finally
            ' Any other exception also releases the attachment files already opened.
            msg.Dispose()
            email.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' This station's IPv4 address, or "" when it has none.
    ''' </summary>
    Function MiIp() As String
        For Each Direccion As IPAddress In Dns.GetHostAddresses(Dns.GetHostName())
            If Direccion.AddressFamily = Sockets.AddressFamily.InterNetwork Then Return Direccion.ToString()
        Next
        Return ""
    End Function

    Sub MostrarConfEmail()

        Try

            Conexion1()

            ' USE NORRENO switches database whatever catalog the connection string names. If row
            ' IDEmail=1 is missing, DatEmail keeps its previous values.
            Dim strSQL As String = "USE NORRENO" & vbCrLf &
                                    "    SELECT * FROM BASEMAIL WHERE IDEmail=1"

            Dim cmd As New SqlClient.SqlCommand(strSQL, cnn)
            Dim rs As SqlClient.SqlDataReader

            rs = cmd.ExecuteReader

            If rs.Read Then

                DatEmail.IMailHost = rs.Item("IMailHost").ToString()
                DatEmail.IMailPort = rs.Item("IMailPort").ToString()
                DatEmail.IMailUser = rs.Item("IMailUser").ToString()
                ' The password is stored as Base64 of ASCII text; invalid Base64 gives Nothing.
                DatEmail.IMailPwd = Encriptacion.DesTo64(rs.Item("IMailPwd").ToString())
                DatEmail.IMailSender = rs.Item("IMailSender").ToString()
                DatEmail.IMailBody = rs.Item("IMailBody").ToString()
                DatEmail.IMailDest1 = rs.Item("IMailDest1").ToString()
                DatEmail.IMailDest2 = rs.Item("IMailDest2").ToString()
                DatEmail.IMailDest3 = rs.Item("IMailDest3").ToString()

                DatEmail.TipoEmail = rs.Item("TipoEmail").ToString()

            End If

            rs.Close()

            MENSERROR = ""

        Catch ex As Exception
            MENSERROR = "Error al ver configuracion de email" & vbNewLine & ex.Message
        Finally
            ' If Conexion1 failed, ExecuteReader throws and MENSERROR is replaced by this method's
            ' message.
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub

End Module
