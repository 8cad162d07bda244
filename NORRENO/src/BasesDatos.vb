' Stores, per code, a list of database names and servers in table BASBD of the NORRENO database.
' Table creation is meant to run first and can be repeated; reading, deleting and saving then work
' on rows keyed by CodBas. Each routine calls Conexion1 before using the shared cnn and closes cnn
' in Finally if it is open. Errors are shown in a message box instead of being thrown to the
' caller.
Imports System.Data.SqlClient

Module BasesDatos
    Public DTABLE_BD As New DataTable
    Sub CrearTablaBasesDatosBack()
        Dim SQLTABBD As String
        ' **************
        ' CREAR TABLA BD
        ' **************
        Conex.Conexion1()
        ' Both steps are guarded, so running this again does nothing on a current table, while a
        ' table made before DBServer existed gains that column as nullable.
        SQLTABBD = "USE NORRENO
                 IF OBJECT_ID (N'dbo.BASBD', N'U') IS NULL
                 BEGIN
                 CREATE TABLE BASBD(
				 CodBas   VARCHAR(15),
				 NameBD   VARCHAR(60),
                 DBServer VARCHAR(60))
				 END;
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='DBServer' AND TABLE_NAME ='BASBD')
    ALTER TABLE BASBD ADD DBServer VARCHAR(60) NULL;"

        Dim comm2 As New SqlCommand(SQLTABBD, cnn)
        Try
            comm2.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Tabla BASBD", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Sub

    Function MostrarDatosBD(Optional ByRef CodBas_F As String = "") As DataTable
        ' ************************************************************
        ' Función para Mostrar los datos solicitado por la Tabla BASBD
        ' Requiere:
        '          * Parámetro CodBas_F : Los códigos que sean necesarios 
        '                                 concatenar para la busqueda.
        ' ************************************************************

        Dim WCADENA As String
        WCADENA = ""
        ' An empty code adds no filter, so every row of BASBD is returned; the (1=1) lets the
        ' optional AND clause be appended without changing the rest of the WHERE.
        If CodBas_F <> "" Then
            WCADENA = "AND CodBas=@CodBas "
        End If
        Try
            Conexion1()

            cmd = New SqlCommand("USE NORRENO
                                  SELECT * FROM BASBD WHERE (1=1) " & WCADENA)
            cmd.Connection = cnn
            If CodBas_F <> "" Then
                cmd.Parameters.AddWithValue("@CodBas", CodBas_F)
            End If
            ' A SELECT reports -1 rows affected, which converts to True, so the adapter branch is
            ' the one taken.
            If cmd.ExecuteNonQuery Then
                Using DT As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(DT)
                        Return DT
                    End Using
                End Using
            Else
                Return Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Mostrar bases de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On any failure the caller gets Nothing after the message, so callers must check for
            ' it before using the table.
            Return Nothing
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Function

    Sub GuardarBD(ByRef CodBas_F As String, ByVal DT_F As DataTable)
        ' *****************************************************************
        ' Guardar Datos de Tablas: BASBD
        ' Requiere:
        '           * Nombre de la sección
        '           * Data table 
        '           * Tabla BDD
        ' *****************************************************************
        If DT_F Is Nothing Then Exit Sub

        ' Saving replaces the code's rows: all existing rows for it are deleted before inserting.
        ' A Nothing table exits earlier and keeps them; an empty table leaves the code with no
        ' rows.
        BorrarBD(CodBas_F)

        If DT_F.Rows.Count <= 0 Then Exit Sub

        ' BorrarBD closed cnn in its Finally, so the connection is prepared again here.
        Conexion1()
        Dim SQLG As String
        SQLG = "USE NORRENO
                         INSERT INTO BASBD(CodBas,NameBD,DBServer) VALUES (@CodBas,@NameBD,@DBServer);"

        Dim comm As New SqlCommand(SQLG, cnn)
        Try
            For i As Integer = 0 To DT_F.Rows.Count - 1
                Dim oRowTAB As DataRow = DT_F.Rows(i)
                comm.Parameters.Clear()
                ' Every row is stored under CodBas_F, whatever code the table row holds; saving
                ' two rows under "A" over three old ones leaves exactly two rows for "A".
                comm.Parameters.AddWithValue("@CodBas", CodBas_F)
                comm.Parameters.AddWithValue("@NameBD", oRowTAB("NameBD").ToString())
                comm.Parameters.AddWithValue("@DBServer", oRowTAB("DBServer").ToString())
                ' Each row is inserted separately; if one fails, the rows inserted before it stay
                ' and the remaining ones are skipped.
                comm.ExecuteNonQuery()
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al guardar BASBD", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try

    End Sub

    Sub BorrarBD(ByRef CodBas_F As String)
        Dim sqlBorrar As String

        Conexion1()

        sqlBorrar = "USE NORRENO
                 DELETE FROM BASBD WHERE CodBas=@CodBas;"

        Dim comm As New SqlCommand(sqlBorrar, cnn)
        ' A Nothing code is sent as an empty string, so the parameter value is never null.
        comm.Parameters.AddWithValue("@CodBas", If(CodBas_F, ""))
        Try
            comm.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al borrar BASBD", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Sub
End Module
