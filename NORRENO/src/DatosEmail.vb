''' <summary>
''' Plain holder for mail connection settings, a body, three recipient slots and a type, all
''' unvalidated strings that start as Nothing.
''' </summary>
Class DatosEmail

    Property IMailHost As String
    Property IMailPort As String
    Property IMailUser As String
    Property IMailPwd As String
    Property IMailSender As String
    Property IMailBody As String
    Property IMailDest1 As String
    Property IMailDest2 As String
    Property IMailDest3 As String


    Property TipoEmail As String

End Class
