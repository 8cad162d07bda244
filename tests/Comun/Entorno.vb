''' <summary>
''' Test helper: where the servers that .ci/run starts on this machine listen (the SQL Server
''' replacement, the FTP and SMTP servers), overridable through environment variables.
''' </summary>
Public Module Entorno
    Public ReadOnly Instancia As String = Valor("BACKEND_SQL_INSTANCE", "127.0.0.1")
    Public ReadOnly UsuarioSQL As String = Valor("BACKEND_SQL_USER", "sa")
    Public ReadOnly ClaveSQL As String = Valor("BACKEND_SQL_PASSWORD", "Respaldo.2026")
    Public ReadOnly ServidorFTP As String = Valor("BACKEND_FTP", "ftp://127.0.0.1:2121")
    Public ReadOnly UsuarioFTP As String = Valor("BACKEND_FTP_USER", "respaldos")
    Public ReadOnly ClaveFTP As String = Valor("BACKEND_FTP_PASSWORD", "ftp.2026")
    Public ReadOnly CarpetaRaizFTP As String = Valor("BACKEND_FTP_ROOT", "/tmp/backend-ftp")
    Public ReadOnly PuertoSMTP As String = Valor("BACKEND_SMTP_PORT", "2525")
    Public ReadOnly CarpetaCorreo As String = Valor("BACKEND_SMTP_DIR", "/tmp/backend-mail")

    Public Function CadenaMaster() As String
        Return "Data Source=" & Instancia & "; initial catalog = master; user id =" & UsuarioSQL & "; password =" & ClaveSQL
    End Function

    ''' <summary>
    ''' Runs a batch on master and returns its first result, for setting up and checking tests.
    ''' </summary>
    Public Function Consultar(Sql As String) As DataTable
        Using Conexion As New SqlClient.SqlConnection(CadenaMaster()), Adaptador As New SqlClient.SqlDataAdapter(Sql, Conexion)
            Dim Tabla As New DataTable
            Adaptador.Fill(Tabla)
            Return Tabla
        End Using
    End Function

    Private Function Valor(Nombre As String, Omision As String) As String
        Dim Texto As String = Environment.GetEnvironmentVariable(Nombre)
        Return If(String.IsNullOrEmpty(Texto), Omision, Texto)
    End Function
End Module
