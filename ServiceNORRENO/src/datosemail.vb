''' <summary>
''' Holds one mail setup that MostrarConfEmail loads from BASEMAIL and Enviar_Correo reads; the port
''' is stored as text.
''' </summary>
Class DatosEmail
    Public Property IMailHost As String
    Public Property IMailPort As String
    Public Property IMailUser As String
    Public Property IMailPwd As String
    Public Property IMailSender As String
    Public Property IMailBody As String
    Public Property IMailDest1 As String
    Public Property IMailDest2 As String
    Public Property IMailDest3 As String
    Public Property TipoEmail As String
End Class
