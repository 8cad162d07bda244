' Keeps a list of backup tasks in the BASTAREAS table of the NORRENO database and runs SQL Server
' backups and zip compression for them. Task and table methods call Conexion1 and start their SQL
' with USE NORRENO, while the backup procedure, the backup run and server-side compression call
' Conexion2. Every database method builds its command on the shared cnn and closes cnn in Finally
' if it is still open. BorrarProcRespaldo has to run before CrearProcRespaldo, because CREATE
' PROCEDURE fails when the procedure already exists, and RespaldoDataBase needs that procedure in
' place. Functions returning strings put the error text into the result, while the Subs and
' MostrarBASTAREAS show errors in a message box.
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression


Module BAS_TAREAS
    ''' <summary>
    ''' Creates BASTAREAS only when it is absent, then adds DBServer, DBUser and DBPasword one at a
    ''' time if they are missing. A table made without those columns is upgraded instead of failing,
    ''' and the batch can be run repeatedly.
    ''' </summary>
    Public Sub CrearTablaTareasPendientes()

        Call Conexion1()

        ' New rows get Estatus 0 and FechaC set to the current time; 0 is not among the codes 1 to
        ' 4 that CambiarStatusTarea names.
        Dim StrSQL As String = "USE NORRENO
	IF OBJECT_ID (N'dbo.BASTAREAS', N'U') IS NULL
		BEGIN
			CREATE TABLE BASTAREAS(
				CodTarea INT IDENTITY (1, 1) PRIMARY KEY NOT NULL,
				DeesBD VARCHAR(100),
				DBServer VARCHAR(60),
                DBUser VARCHAR(60),
                DBPasword VARCHAR(60),
				SoloComp INT DEFAULT((0)) NOT NULL,
				FechaC DATETIME DEFAULT((GETDATE())) NOT NULL,
				Ruta1 VARCHAR(MAX),
				Ruta2 VARCHAR(MAX),
				Ruta3 VARCHAR(MAX),
				Ruta4 VARCHAR(MAX),
				EsFTP INT,
				ServerFTP  VARCHAR(60),
				UserFTP    VARCHAR(60),
				PassFTP    VARCHAR(60),
				CarpetaFTP VARCHAR(60),
				EliminaDias INT DEFAULT((0)) NOT NULL,
				CodBas VARCHAR(15),
				DesBas VARCHAR(60),
				CodEsta VARCHAR(15),
				Estatus INT DEFAULT((0)) NOT NULL,
				Coment VARCHAR(MAX))
			END;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBServer' AND TABLE_NAME ='BASTAREAS')
    ALTER TABLE BASTAREAS ADD DBServer VARCHAR(60) NULL;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBUser' AND TABLE_NAME ='BASTAREAS')
    ALTER TABLE BASTAREAS ADD DBUser VARCHAR(60) NULL;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBPasword' AND TABLE_NAME ='BASTAREAS')
    ALTER TABLE BASTAREAS ADD DBPasword VARCHAR(60) NULL;"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        Try
            CMD.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Tabla BASTAREAS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removing the procedure first lets CrearProcRespaldo run without hitting an already-exists
    ''' error.
    ''' </summary>
    Public Sub BorrarProcRespaldo()

        Call Conexion2()

        Dim StrSQL As String = "IF EXISTS (SELECT * FROM sysobjects WHERE name='SP_BAS_BACKUP_SOLDANEX') 
                 BEGIN
                 DROP PROCEDURE [dbo].[SP_BAS_BACKUP_SOLDANEX]
                 END"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        Try
            CMD.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al borrar Procedimiento respaldos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' The procedure reuses a dump device named after the database. It drops any device with that
    ''' name, registers a disk device at Ruta and NameAr joined by a backslash, and backs up WITH
    ''' INIT, so an existing file at that path is overwritten. It then returns one row with that
    ''' path, the database name and the current time.
    ''' </summary>
    Public Sub CrearProcRespaldo()

        Call Conexion2()

        Dim StrSQL As String = "CREATE PROCEDURE [dbo].[SP_BAS_BACKUP_SOLDANEX]
@NameDB VARCHAR(40),
@Ruta VARCHAR(MAX),
@NameAr VARCHAR(MAX)
WITH ENCRYPTION
AS
DECLARE	@RutaBack VARCHAR(MAX)
		SET @RutaBack = @Ruta + '\'+ @NameAr
	IF EXISTS(Select Name From master.dbo.Sysdevices Where Name = @NameDB)
		BEGIN
			EXEC sp_dropdevice @NameDB
		END;
	IF NOT EXISTS(Select Name From master.dbo.Sysdevices Where Name = @NameDB)
		BEGIN
			EXEC sp_addumpdevice 'disk', @NameDB, @RutaBack
			BACKUP DATABASE @NameDB TO @NameDB WITH INIT
		END
	SELECT @RutaBack Ruta,@NameDB BaseDatos,GETDATE() FechaC"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        Try
            CMD.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Procedimiento respaldos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Returns the procedure's row joined as BaseDatos|Ruta|FechaC. For NameDB VENTAS, Ruta D:\Resp
    ''' and NameAr VENTAS.bak, the result starts with VENTAS|D:\Resp\VENTAS.bak|. With no row the
    ''' result is empty, and on an exception the first field is Error. Nothing arguments are sent as
    ''' empty strings.
    ''' </summary>
    Public Function RespaldoDataBase(ByRef NameBD_F As String, ByVal Ruta_F As String, ByVal NombreArch_F As String) As String

        Call Conexion2()
        Dim msg_F As String = ""

        Dim StrSQL As String = "EXEC SP_BAS_BACKUP_SOLDANEX @NameDB,@Ruta,@NameAr"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        CMD.Parameters.AddWithValue("@NameDB", If(NameBD_F, ""))
        CMD.Parameters.AddWithValue("@Ruta", If(Ruta_F, ""))
        CMD.Parameters.AddWithValue("@NameAr", If(NombreArch_F, ""))
        ' 18000 seconds is five hours, well past the 30-second default, so long backups are not
        ' cut off by the client.
        Dim TimeInSeconds As Integer = 18000

        CMD.CommandType = CommandType.Text
        CMD.CommandTimeout = TimeInSeconds

        Try


            Dim DR As SqlClient.SqlDataReader = CMD.ExecuteReader
            If DR.Read Then
                msg_F = DR.Item("BaseDatos").ToString & "|" & DR.Item("Ruta").ToString & "|" & DR.Item("FechaC").ToString
            End If
            RespaldoDataBase = msg_F
        Catch ex As Exception
            msg_F = "Error|Error ejecutando respaldo" & vbNewLine & ex.Message & vbNewLine & "Hora de exepción: " & Format(Now(), "H:mm:ss")
            RespaldoDataBase = msg_F
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' A code that matches no row deletes nothing and raises no error.
    ''' </summary>
    Public Sub BorrarTarea(ByRef CodTarea_F As String)

        Call Conexion1()

        Dim StrSQL As String = "USE NORRENO
    DELETE FROM BASTAREAS WHERE CodTarea=@CodTarea;"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        CMD.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            CMD.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al borrar tarea", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Besides writing the new code, it stamps FechaC with the current time. The result names the
    ''' status for codes 1 Realizado, 2 Pendiente, 3 Guardando and 4 Error.
    ''' </summary>
    Public Function CambiarStatusTarea(ByRef CodTarea_F As String, ByVal Estatus_F As String) As String

        Call Conexion1()

        Dim StrSQL As String = "USE NORRENO
    UPDATE BASTAREAS SET Estatus=@Estatus,FechaC=GETDATE() WHERE CodTarea=@CodTarea;"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        CMD.Parameters.AddWithValue("@Estatus", If(Estatus_F, ""))
        CMD.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            CMD.ExecuteNonQuery()
            ' Any other code is still written to the row, but the message then ends after "a "
            ' with no status name.
            Dim status_F As String = ""
            If Estatus_F = "1" Then
                status_F = "Realizado"
            End If
            If Estatus_F = "2" Then
                status_F = "Pendiente"
            End If
            If Estatus_F = "3" Then
                status_F = "Guardando"
            End If
            If Estatus_F = "4" Then
                status_F = "Error"
            End If

            CambiarStatusTarea = "Estatus modificado a " & status_F
        Catch ex As Exception
            CambiarStatusTarea = "Error al modificar estatus" & vbNewLine & ex.Message
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' A result of Nothing means the update ran; any other result is the error text.
    ''' </summary>
    Public Function CambiarComentTarea(ByRef CodTarea_F As String, ByVal Comentario_F As String) As String

        Call Conexion1()

        Dim StrSQL As String = "USE NORRENO
    UPDATE BASTAREAS SET Coment=@Coment WHERE CodTarea=@CodTarea;"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        CMD.Parameters.AddWithValue("@Coment", If(Comentario_F, ""))
        CMD.Parameters.AddWithValue("@CodTarea", If(CodTarea_F, ""))
        Try
            CMD.ExecuteNonQuery()
            CambiarComentTarea = Nothing
        Catch ex As Exception
            CambiarComentTarea = "Error al modificar comentario" & vbNewLine & ex.Message
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Tasks come back newest first by CodTarea. The query runs on the shared cmd field instead of
    ''' a local command.
    ''' </summary>
    Public Function MostrarBASTAREAS() As DataTable

        Try
            Call Conexion1()

            cmd = New SqlCommand("USE NORRENO
    SELECT  CodTarea,DeesBD,DBServer,DBUser,DBPasword,SoloComp,FechaC,
            Ruta1,Ruta2,Ruta3,Ruta4,
            EsFTP,ServerFTP,UserFTP,PassFTP,CarpetaFTP,
            EliminaDias,CodBas,DesBas,CodEsta,Estatus,Coment
FROM BASTAREAS ORDER BY CodTarea DESC")
            cmd.Connection = cnn

            ' The batch is run once through ExecuteNonQuery, and only a nonzero count leads the
            ' adapter to run the query again to fill the table. A zero count returns Nothing.
            If cmd.ExecuteNonQuery = 0 Then
                'NO HAY RESULTADOS
            Else
                Using dt = New DataTable()
                    Using sa = New SqlDataAdapter(cmd)
                        sa.Fill(dt)
                        Return dt
                    End Using
                End Using
            End If
            Return Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar tareas pendientes", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Inserts one BASTAREAS row for each DataTable row, and nothing happens for a Nothing or empty
    ''' table. CodTarea, FechaC and Estatus come from the column defaults. Every cell is sent as
    ''' text, so DBNull cells arrive as empty strings. A table lacking any of the 18 named columns
    ''' throws on its first row.
    ''' </summary>
    Public Sub InsertarTarea(ByRef DT_F As DataTable)

        If DT_F IsNot Nothing AndAlso DT_F.Rows.Count > 0 Then

            Call Conexion1()

            Dim StrSQL As String = "USE NORRENO
                         INSERT INTO BASTAREAS(DeesBD,SoloComp,Ruta1,Ruta2,Ruta3,Ruta4,EsFTP,ServerFTP,UserFTP,PassFTP,CarpetaFTP,EliminaDias,CodBas,DesBas,CodEsta,DBServer,DBUser,DBPasword) 
                                       VALUES (@DeesBD,@SoloComp,@Ruta1,@Ruta2,@Ruta3,@Ruta4,@EsFTP,@ServerFTP,@UserFTP,@PassFTP,@CarpetaFTP,@EliminaDias,@CodBas,@DesBas,@CodEsta,@DBServer,@DBUser,@DBPasword);"
            Dim CMD As New SqlCommand(StrSQL, cnn)
            ' No transaction wraps the loop. An error stops at the failing row, keeps the rows
            ' already inserted and shows one message.
            Try
                For I As Integer = 0 To DT_F.Rows.Count - 1
                    Dim DR As DataRow = DT_F.Rows(I)
                    ' One command is reused for all rows, so its parameters are cleared before
                    ' each row is bound.
                    CMD.Parameters.Clear()
                    CMD.Parameters.AddWithValue("@DeesBD", DR("DeesBD").ToString())
                    CMD.Parameters.AddWithValue("@SoloComp", DR("SoloComp").ToString())
                    CMD.Parameters.AddWithValue("@Ruta1", DR("Ruta1").ToString())
                    CMD.Parameters.AddWithValue("@Ruta2", DR("Ruta2").ToString())
                    CMD.Parameters.AddWithValue("@Ruta3", DR("Ruta3").ToString())
                    CMD.Parameters.AddWithValue("@Ruta4", DR("Ruta4").ToString())
                    CMD.Parameters.AddWithValue("@EsFTP", DR("EsFTP").ToString())
                    CMD.Parameters.AddWithValue("@ServerFTP", DR("ServerFTP").ToString())
                    CMD.Parameters.AddWithValue("@UserFTP", DR("UserFTP").ToString())
                    CMD.Parameters.AddWithValue("@PassFTP", DR("PassFTP").ToString())
                    CMD.Parameters.AddWithValue("@CarpetaFTP", DR("CarpetaFTP").ToString())
                    CMD.Parameters.AddWithValue("@EliminaDias", DR("EliminaDias").ToString())
                    CMD.Parameters.AddWithValue("@CodBas", DR("CodBas").ToString())
                    CMD.Parameters.AddWithValue("@DesBas", DR("DesBas").ToString())
                    CMD.Parameters.AddWithValue("@CodEsta", DR("CodEsta").ToString())
                    CMD.Parameters.AddWithValue("@DBServer", DR("DBServer").ToString())
                    CMD.Parameters.AddWithValue("@DBUser", DR("DBUser").ToString())
                    CMD.Parameters.AddWithValue("@DBPasword", DR("DBPasword").ToString())
                    CMD.ExecuteNonQuery()
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error al insertar tarea pendiente", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If cnn.State = ConnectionState.Open Then
                    cnn.Close()
                End If

            End Try


        End If
    End Sub

    ''' <summary>
    ''' Writes a zip holding a single entry named after the input file's name, without its folder.
    ''' FileMode.Create replaces any existing archivoSalida. The success text gives that name, the
    ''' zip size in KB from ObtenerSizeArchivo and the finishing time; a failure returns the output
    ''' path with the exception message.
    ''' </summary>
    Public Function ComprimirArchivo(ByVal archivoEntrada As String, ByVal archivoSalida As String) As String

        Try

            Dim msg As String = ""

            Dim source As New FileInfo(archivoEntrada)
            'Recuperamos el archivo leyendolo con un FileStream (para sólo lectura)
            Using inFile As FileStream = source.OpenRead()
                'Escribimos un nuevo archivo con compresión usando un
                ' FileStream en modo creación.
                Using outFile As FileStream = New FileStream(archivoSalida, FileMode.Create)
                    'Creamos un objeto ZipArchive que representará el archivo zip fisicamente
                    Using archive = New ZipArchive(outFile, ZipArchiveMode.Create)
                        'Creamos un objeto ZipArchiveEntry que representará nuestro archivo dentro del zip
                        'y usamos el método CreateEntry para agregarlo. Tenemos que asignarle un nombre
                        Dim zipEntry As Stream = archive.CreateEntry(source.Name).Open()
                        ' The entry stream compresses what is copied into it; it must be closed
                        ' before the archive is disposed so the entry is complete.
                        inFile.CopyTo(zipEntry)
                        zipEntry.Close()
                        ' Disposing the archive writes the zip's directory, and this must happen
                        ' before outFile is closed.
                        archive.Dispose()
                        'cerramos el archivo
                    End Using
                    outFile.Close()
                End Using
                inFile.Close()
            End Using

            msg = "Comprimir exitoso!" & vbNewLine
            msg &= source.Name & " Tamaño " & ObtenerSizeArchivo(archivoSalida, "KB") & vbNewLine
            msg &= "Hora de fin: " & Format(Now(), "H:mm:ss")
            ComprimirArchivo = msg
        Catch ex As Exception
            ComprimirArchivo = "Error al comprimir " & archivoSalida & vbNewLine & ex.Message & vbNewLine & "Hora de exepción: " & Format(Now(), "H:mm:ss")
        End Try
    End Function

    ''' <summary>
    ''' Compresses on the database server through xp_cmdshell and PowerShell's Compress-Archive, so
    ''' both paths are resolved on the server, not on this machine.
    ''' </summary>
    Public Function ComprimirArchivoSQL(ByVal archivoEntrada As String, ByVal archivoSalida As String) As String

        Call Conexion2()
        Dim msg_F As String = ""

        Dim StrSQL As String = "EXEC master..xp_cmdshell @Comando"
        Dim CMD As New SqlCommand(StrSQL, cnn)
        ' Each path goes through LiteralPowerShell, so spaces and quote characters stay inside one
        ' PowerShell argument.
        Dim Script As String = "Compress-Archive -Path " & LiteralPowerShell(archivoEntrada) & " -DestinationPath " & LiteralPowerShell(archivoSalida)
        ' -EncodedCommand expects Base64 of UTF-16LE text, which Encoding.Unicode produces. The
        ' cmd line therefore holds only Base64 characters after the fixed prefix.
        Dim ScriptCodificado As String = Convert.ToBase64String(System.Text.Encoding.Unicode.GetBytes(Script))
        CMD.Parameters.AddWithValue("@Comando", "powershell -EncodedCommand " & ScriptCodificado)
        Dim TimeInSeconds As Integer = 18000
        CMD.CommandType = CommandType.Text
        CMD.CommandTimeout = TimeInSeconds

        Try

            ' Only the first row of xp_cmdshell's output column is returned. When Compress-Archive
            ' prints nothing, that row holds NULL and the result is an empty string.
            Dim DR As SqlClient.SqlDataReader = CMD.ExecuteReader
            If DR.Read Then
                msg_F = DR.Item("output").ToString
            End If
            ComprimirArchivoSQL = msg_F
        Catch ex As Exception
            msg_F = "Error|Error comprimiendo respaldo" & vbNewLine & ex.Message
            ComprimirArchivoSQL = msg_F
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Wraps the value in single quotes as a PowerShell verbatim string. It doubles every character
    ''' PowerShell treats as a single quote: the ASCII one and U+2018 to U+201B. For O'Neil it
    ''' returns 'O''Neil', and Nothing gives ''.
    ''' </summary>
    Private Function LiteralPowerShell(ByVal valor As String) As String
        Dim sb As New System.Text.StringBuilder("'")
        For Each c As Char In If(valor, "")
            sb.Append(c)
            If c = "'"c OrElse c = ChrW(&H2018) OrElse c = ChrW(&H2019) OrElse c = ChrW(&H201A) OrElse c = ChrW(&H201B) Then
                sb.Append(c)
            End If
        Next
        sb.Append("'")
        Return sb.ToString()
    End Function


End Module
