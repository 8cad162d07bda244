' Keeps per-code backup settings in the BASCONF table of the NORRENO database. CrearTablaConfig
' creates the table or adds missing columns. GuardarConfig upserts rows from a DataTable,
' MostrarBASCONF reads them back joined with their BASFTP settings, and BorrarConfig removes a
' code from BASCONF and two related tables. Each method calls Conexion1 and then runs its command
' on the shared connection cnn, and the three writers close cnn in a Finally block. Database
' errors are shown in a message box instead of being thrown, so a failed read returns Nothing and
' a failed write simply ends.
Imports System.Data.SqlClient

Module BAS_CONFIG
    Public CodBas As String
    Public DTABLE_CONFIG As New DataTable

    Public Sub CrearTablaConfig()

        ' Conexion1 is called before the command is built on the shared cnn. The Finally below
        ' closes cnn only if it is open, so a failed script still releases it.
        Conexion1()

        ' The batch can run repeatedly: OBJECT_ID skips CREATE when BASCONF exists, and each
        ' INFORMATION_SCHEMA check adds DBServer, DBUser or DBPasword only to a table that lacks
        ' that column. Flag and count columns are INT NOT NULL with a default of 0, so a row
        ' inserted without them reads as off or zero.
        Dim SQL As String = "USE NORRENO
	IF OBJECT_ID (N'dbo.BASCONF', N'U') IS NULL
		BEGIN
			CREATE TABLE BASCONF(
			CodBas   VARCHAR(15) PRIMARY KEY NOT NULL,
			Descrip  VARCHAR(60),
			SoloComp INT DEFAULT((0)) NOT NULL,
			Ruta1    VARCHAR(120),
			Ruta2    VARCHAR(120),
			Ruta3    VARCHAR(120),
			Ruta4    VARCHAR(120),
			EsFTP    INT DEFAULT((0)) NOT NULL,
			EsDiario INT DEFAULT((0)) NOT NULL,
			EsLunes     INT DEFAULT((0)) NOT NULL,
			EsMartes    INT DEFAULT((0)) NOT NULL,
			EsMiercoles INT DEFAULT((0)) NOT NULL,
			EsJueves    INT DEFAULT((0)) NOT NULL,
			EsViernes   INT DEFAULT((0)) NOT NULL,
			EsSabado    INT DEFAULT((0)) NOT NULL,
			EsDomingo   INT DEFAULT((0)) NOT NULL,
			HoraD    TIME,
			EsTiempo INT DEFAULT((0)) NOT NULL,
			CadaMin  INT DEFAULT((0)) NOT NULL,
			EliminaDias INT DEFAULT((0)) NOT NULL,
			FechaC   DATETIME,
			DBServer  VARCHAR(60),
            DBUser    VARCHAR(60),
            DBPasword VARCHAR(60))
		END;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBServer' AND TABLE_NAME ='BASCONF')
    ALTER TABLE BASCONF ADD DBServer VARCHAR(60) NULL;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBUser' AND TABLE_NAME ='BASCONF')
    ALTER TABLE BASCONF ADD DBUser VARCHAR(60) NULL;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBPasword' AND TABLE_NAME ='BASCONF')
    ALTER TABLE BASCONF ADD DBPasword VARCHAR(60) NULL;"

        Dim CMD As New SqlClient.SqlCommand(SQL, cnn)

        Try

            ' Errors are shown and swallowed, so the caller carries on even if the table could not
            ' be created or altered.
            CMD.ExecuteNonQuery()
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error al Crear Tabla BASCONF", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Returns all configurations, or only the one whose code equals CodBas_F when it is not empty.
    ''' Each row also carries BASFTP's Servidor, Usuario, Pass and Carpeta, renamed to ServerFTP,
    ''' UserFTP, PassFTP and CarpetaFTP. The LEFT JOIN keeps a configuration that has no FTP row,
    ''' with those four columns null.
    ''' </summary>
    Public Function MostrarBASCONF(Optional ByRef CodBas_F As String = "") As DataTable

        Dim sqlSoloUna As String = ""

        If CodBas_F <> "" Then
            sqlSoloUna = "AND  A.CodBas=@CodBas "
        End If

        Try
            'UNA CONEXION POR EXCEPCION YA QUE VA SER LLAMADA POR AUTOEnviarFTP
            Conexion1()
            ' WHERE (1=1) gives the optional filter a clause to attach to with AND. The filter
            ' compares against the @CodBas parameter instead of placing the code in the SQL text.
            cmd = New SqlCommand("USE NORRENO
                                  SELECT A.*,B.Servidor ServerFTP,B.Usuario UserFTP,B.Pass PassFTP,B.Carpeta CarpetaFTP FROM BASCONF A
				                  LEFT JOIN BASFTP B ON B.CodBas=A.CodBas
                                  WHERE (1=1) " & sqlSoloUna)
            If CodBas_F <> "" Then
                cmd.Parameters.AddWithValue("@CodBas", CodBas_F)
            End If
            cmd.Connection = cnn
            ' For a SELECT, ExecuteNonQuery returns -1, which VB converts to True, so the adapter
            ' fill runs whenever the statement executes without an exception.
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
            ' On any error the message is shown and Nothing is returned, so callers must test for
            ' Nothing before reading rows.
            MessageBox.Show(ex.Message, "Error al Mostrar configuración", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Writes each row of DT_F as an upsert keyed on CodBas. A Nothing or empty table returns
    ''' before Conexion1 is called.
    ''' </summary>
    Public Sub GuardarConfig(ByRef DT_F As DataTable)
        If DT_F Is Nothing Then
            Exit Sub
        End If
        If DT_F.Rows.Count <= 0 Then
            Exit Sub
        End If

        Conexion1()

        ' MERGE updates the row with the same CodBas or inserts a new one. FechaC is set to
        ' GETDATE() only on insert, so later saves keep the original creation time.
        Dim SQL As String = "USE NORRENO
                         MERGE BASCONF A
                         USING (SELECT @CodBas AS CodBas) AS B ON B.CodBas = A.CodBas
                         WHEN MATCHED THEN
                         UPDATE SET 
                            Descrip=@Descrip,SoloComp=@SoloComp,Ruta1=@Ruta1,Ruta2=@Ruta2,Ruta3=@Ruta3,Ruta4=@Ruta4,
                            EsFTP=@EsFTP,EsDiario=@EsDiario,
                            EsLunes=@EsLunes,EsMartes=@EsMartes,EsMiercoles=@EsMiercoles,EsJueves=@EsJueves,EsViernes=@EsViernes,EsSabado=@EsSabado,EsDomingo=@EsDomingo,
                            HoraD=@HoraD,EsTiempo=@EsTiempo,CadaMin=@CadaMin,EliminaDias=@EliminaDias,
                            DBServer=@DBServer,DBUser=@DBUser,DBPasword=@DBPasword
                         WHEN NOT MATCHED THEN
                            INSERT (CodBas,Descrip,SoloComp,Ruta1,Ruta2,Ruta3,Ruta4,EsFTP,EsDiario,EsLunes,EsMartes,EsMiercoles,EsJueves,EsViernes,EsSabado,EsDomingo,HoraD,EsTiempo,CadaMin,EliminaDias,FechaC,DBServer,DBUser,DBPasword) 
                            VALUES (@CodBas,@Descrip,@SoloComp,@Ruta1,@Ruta2,@Ruta3,@Ruta4,@EsFTP,@EsDiario,@EsLunes,@EsMartes,@EsMiercoles,@EsJueves,@EsViernes,@EsSabado,@EsDomingo,@HoraD,@EsTiempo,@CadaMin,@EliminaDias,GETDATE(),@DBServer,@DBUser,@DBPasword);"
        Dim cms As New SqlClient.SqlCommand(SQL, cnn)

        Try
            ' Rows are sent one at a time without a transaction. If a row fails, the message is
            ' shown and the loop stops, and rows already merged stay saved.
            For n As Integer = 0 To DT_F.Rows.Count - 1
                Dim dr As DataRow = DT_F.Rows(n)
                ' The same command is reused for every row, so the previous row's parameters are
                ' cleared before the same names are added again.
                cms.Parameters.Clear()
                ' Every value is sent as text via ToString and SQL Server converts it to the
                ' column's type. DT_F must have all these columns under these exact names, or the
                ' row indexer throws.
                cms.Parameters.AddWithValue("@CodBas", dr("CodBas").ToString())
                cms.Parameters.AddWithValue("@Descrip", dr("Descrip").ToString())
                cms.Parameters.AddWithValue("@SoloComp", dr("SoloComp").ToString())
                cms.Parameters.AddWithValue("@Ruta1", dr("Ruta1").ToString())
                cms.Parameters.AddWithValue("@Ruta2", dr("Ruta2").ToString())
                cms.Parameters.AddWithValue("@Ruta3", dr("Ruta3").ToString())
                cms.Parameters.AddWithValue("@Ruta4", dr("Ruta4").ToString())
                cms.Parameters.AddWithValue("@EsFTP", dr("EsFTP").ToString())
                cms.Parameters.AddWithValue("@EsDiario", dr("EsDiario").ToString())
                cms.Parameters.AddWithValue("@EsLunes", dr("EsLunes").ToString())
                cms.Parameters.AddWithValue("@EsMartes", dr("EsMartes").ToString())
                cms.Parameters.AddWithValue("@EsMiercoles", dr("EsMiercoles").ToString())
                cms.Parameters.AddWithValue("@EsJueves", dr("EsJueves").ToString())
                cms.Parameters.AddWithValue("@EsViernes", dr("EsViernes").ToString())
                cms.Parameters.AddWithValue("@EsSabado", dr("EsSabado").ToString())
                cms.Parameters.AddWithValue("@EsDomingo", dr("EsDomingo").ToString())
                cms.Parameters.AddWithValue("@HoraD", dr("HoraD").ToString())
                cms.Parameters.AddWithValue("@EsTiempo", dr("EsTiempo").ToString())
                cms.Parameters.AddWithValue("@CadaMin", dr("CadaMin").ToString())
                cms.Parameters.AddWithValue("@EliminaDias", dr("EliminaDias").ToString())

                cms.Parameters.AddWithValue("@DBServer", dr("DBServer").ToString())
                cms.Parameters.AddWithValue("@DBUser", dr("DBUser").ToString())
                cms.Parameters.AddWithValue("@DBPasword", dr("DBPasword").ToString())

                cms.ExecuteNonQuery()
            Next
        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error al guardar BASCONF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Removes the code from BASCONF, BASBD and BASTAREAS in one batch sharing a single parameter.
    ''' A Nothing code is replaced before binding so the parameter always has a value.
    ''' </summary>
    Public Sub BorrarConfig(ByRef CodBas_F As String)

        Conexion1()

        Dim SQL As String = "USE NORRENO
                 DELETE FROM BASCONF WHERE CodBas=@CodBas;
                 DELETE FROM BASBD WHERE CodBas=@CodBas;
                 DELETE FROM BASTAREAS WHERE CodBas=@CodBas;"
        Dim cms As New SqlClient.SqlCommand(SQL, cnn)
        cms.Parameters.AddWithValue("@CodBas", If(CodBas_F, ""))

        Try


            cms.ExecuteNonQuery()

        Catch EX As Exception
            MessageBox.Show(EX.Message, "Error al borrar BASCONF", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub
End Module
