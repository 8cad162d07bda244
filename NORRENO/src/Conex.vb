' Keeps the program's shared SQL Server connection and a local file of saved connection profiles,
' and builds the NORRENO database on the server. MostrarConexiones reads the profile file at
' Dir_ConexApp into a DataTable. The status, insert, rename and delete routines change that table
' in memory, and GuardarTablaEnTxT writes it back whole, with every field passed through Encriptar
' or Desencriptar. CadConexDLL picks the active profile, checks that NORRENO exists on its server,
' and stores the resulting string in ConxSQL1, which Conexion1 opens into the shared cnn. The
' database routines shown here open cnn through Conexion1 and close it in a Finally block, so cnn
' is not left open between their calls.
Imports System.Data.OleDb
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports System.IO


Module Conex

    ''' <summary>
    ''' Conexion1 and Conexion2 replace this with a new SqlConnection on every call, so a reference
    ''' taken earlier still points at the earlier connection object.
    ''' </summary>
    Public cnn As New SqlConnection
    ''' <summary>
    ''' IDServSQL and MostrarInstal reuse this shared command. The other routines declare a local
    ''' cmd that hides it.
    ''' </summary>
    Public cmd As New SqlCommand

    Public ConxSQL2 As String
    ''' <summary>
    ''' Read once from the saved setting when the module loads. CadConexDLL later overwrites both
    ''' this field and the setting.
    ''' </summary>
    Public ConxSQL1 As String = My.Settings.ConxSQL
    Public PaisAct As String
    Public Directorio As String = "C:\SOLDANEX"
    Public Dir_ConexApp As String = Directorio & "\ConexApp.dll"
    Public conx As String

    Public IdVersion As String
    Public MesCurso As String
    ''' <summary>
    ''' Keeps at most the first ten characters of the computer name, trimmed. A 12-character name
    ''' keeps its first 10. The result is the BASINSTAL key, and InsertarRegInstal compares it with
    ''' the server's machine name.
    ''' </summary>
    Public Estacion As String = Trim(Mid(My.Computer.Name, 1, 10))
    Public Txt_Conex As String
    Public BotonPres As String
    Public MENSERROR As String

    ''' <summary>
    ''' Returns True once cnn is open, or False after showing the error. With no As clause the
    ''' declared return type is Object.
    ''' </summary>
    Public Function Conexion1()

        Try

            cnn = New SqlConnection(ConxSQL1)
            cnn.Open()
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Conectar Base de Datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False

        End Try


    End Function
    ''' <summary>
    ''' Same as Conexion1 but uses ConxSQL2, which nothing in this module assigns.
    ''' </summary>
    Public Function Conexion2()

        Try

            cnn = New SqlConnection(ConxSQL2)
            cnn.Open()
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Conectar Base de Datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    Public Sub CrearBaseDatos()

        Dim SQL As String

        Conexion1()


        ' The script switches to master itself, so the catalog named in ConxSQL1 does not matter.
        ' IF NOT EXISTS turns a repeat run into a no-op.
        SQL = "USE [master]
              IF NOT EXISTS (SELECT * FROM sysdatabases WHERE (name = 'NORRENO')) 
              BEGIN
	          CREATE DATABASE NORRENO
              END"

        Dim cmd As SqlCommand = New SqlCommand(SQL, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Base de Datos", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Makes the folder and, only when the profile file is missing, writes a header of the nine
    ''' encoded column names joined by "|" with no trailing newline. MostrarConexiones reads such a
    ''' file back as a table with these columns and zero rows.
    ''' </summary>
    Public Sub CrearDirectorioConexiones()

        Dim Separador As String = "|"
        Try

            ' Nothing happens when the folder already exists.
            My.Computer.FileSystem.CreateDirectory(Directorio)
            Dim Clave() As String = Split("Descrip|DesIstan|DesBD|Usuario|Pass|CadConex|Pais|App|Status", "|")

            If Not File.Exists(Dir_ConexApp) Then

                Dim Stream As New System.IO.StreamWriter(Dir_ConexApp)
                Dim xcont As Integer = Clave.Count - 1

                For i As Integer = 0 To Clave.Count - 1

                    ' Only the last name gets no separator, so nine names produce eight "|"
                    ' characters.
                    If i = xcont Then Separador = ""
                    Stream.Write(Encriptar(Clave(i)) & Separador)


                Next i

                Stream.Close()

            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al crear directorio de conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

        Separador = "|"

    End Sub

    ''' <summary>
    ''' Clears Status on every active NORRENO row and saves. Callers then set a single row to "1",
    ''' which keeps at most one active NORRENO connection. Rows of other apps are not touched.
    ''' </summary>
    Public Sub ModificarStatus()
        Try
            Dim dt As DataTable = MostrarConexiones()
            Dim indice As Integer = 0

            ' Finds the position of Status by name, so the column order in the file is not
            ' assumed.
            For Each colum As DataColumn In dt.Columns
                If colum.ColumnName = "Status" Then
                    indice = dt.Columns.IndexOf(colum)
                End If
            Next

            ' Every column is built as String by MostrarConexiones, so Status is compared as text
            ' '1', not as a number.
            Dim conf As DataRow() = dt.Select("Status='1' AND App='NORRENO'")
            For Each x As DataRow In conf
                x.SetField(Of String)(indice, "0")
            Next

            GuardarTablaEnTxT(dt)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al modificar Status de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Cadena is passed ByRef but only read. The first call saves the table with every NORRENO row
    ''' cleared. The file is then read again and each row with this exact string is marked "1", then
    ''' saved.
    ''' </summary>
    Public Sub CambiarStatusConexActual(ByRef Cadena As String)
        ModificarStatus()
        Try
            Dim dt As DataTable = MostrarConexiones()
            Dim indice As Integer = 0
            For Each colum As DataColumn In dt.Columns
                If colum.ColumnName = "Status" Then
                    indice = dt.Columns.IndexOf(colum)
                End If
            Next

            ' Single quotes are doubled so the value stays inside the filter literal. For example,
            ' a password containing o'k becomes o''k.
            Dim conf As DataRow() = dt.Select("CadConex='" & Cadena.Replace("'", "''") & "' AND App='NORRENO'")
            For Each x As DataRow In conf
                x.SetField(Of String)(indice, "1")
            Next

            GuardarTablaEnTxT(dt)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al cambiar status conexion", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Matches on the exact connection string and App. A match is updated in place, otherwise a row
    ''' is appended. Either way it ends as the only active NORRENO row. CadConex is not rewritten in
    ''' the update branch because it is the key that was matched.
    ''' </summary>
    Public Sub InsertarRegConex()
        ModificarStatus()
        Try

            Dim Tabla As DataTable = MostrarConexiones()
            ' Uses the same layout as CadConexDLL, always with catalog master. The match below is
            ' an exact text comparison, spaces included, so a stored string with different spacing
            ' counts as a different profile.
            Dim Cadena As String = "Data Source=" & Form2.TextBox1.Text & "; initial catalog = master; user id =" & Form2.TextBox3.Text & "; password =" & Form2.TextBox4.Text
            Dim Ubicado As Integer = 0
            Dim IndRow As Integer = 0

            For i As Integer = 0 To Tabla.Rows.Count - 1
                Dim fila As DataRow = Tabla.Rows(i)
                If CStr(fila("CadConex")) = Cadena And CStr(fila("App")) = "NORRENO" Then
                    Ubicado = 1
                    IndRow = i
                    Exit For
                End If
            Next

            ' Ubicado works only as a found flag, 0 or 1, and IndRow is meaningful only when it is
            ' 1.
            If Ubicado > 0 Then
                Dim NFila As DataRow = Tabla.Rows(IndRow)

                NFila("Descrip") = Form2.TextBox5.Text
                NFila("DesIstan") = Form2.TextBox1.Text
                NFila("DesBD") = "master"
                NFila("Usuario") = Form2.TextBox3.Text
                NFila("Pass") = Form2.TextBox4.Text
                NFila("Pais") = Form2.ComboBox1.Text
                NFila("App") = "NORRENO"
                NFila("Status") = "1"
            Else
                Dim NFila As DataRow
                NFila = Tabla.NewRow()
                NFila("Descrip") = Form2.TextBox5.Text
                NFila("DesIstan") = Form2.TextBox1.Text
                NFila("DesBD") = "master"
                NFila("Usuario") = Form2.TextBox3.Text
                NFila("Pass") = Form2.TextBox4.Text
                NFila("CadConex") = Cadena
                NFila("Pais") = Form2.ComboBox1.Text
                NFila("App") = "NORRENO"
                NFila("Status") = "1"
                Tabla.Rows.Add(NFila)
            End If

            GuardarTablaEnTxT(Tabla)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al insertar registro de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' The table is passed ByRef but never reassigned. Rows are separated by NewLine, and the last
    ''' row gets no trailing newline. MostrarConexiones turns every NewLine-separated piece into a
    ''' row, so a trailing newline would come back as an extra row.
    ''' </summary>
    Public Sub GuardarTablaEnTxT(ByRef DataTable As DataTable)

        Try

            Dim columna As Integer

            ' With zero rows the file is made again with its header alone, as on a first start, so
            ' removing the last remaining connection reaches disk too.
            If DataTable.Rows.Count > 0 Then

                Using sw As New StreamWriter(Dir_ConexApp)

                    ' Writes every column but the last followed by "|", then the last followed by
                    ' a newline. With nine columns, indices 0 to 7 get "|" and index 8 ends the
                    ' header line.
                    For columna = 0 To DataTable.Columns.Count - 2
                        sw.Write(Encriptar(DataTable.Columns(columna).ColumnName) & "|")
                    Next

                    sw.Write(Encriptar(DataTable.Columns(DataTable.Columns.Count - 1).ColumnName) & Environment.NewLine)

                    ' Stops one row short, because the last row is written below without a line
                    ' break.
                    For nfila As Integer = 0 To DataTable.Rows.Count - 2
                        For columna = 0 To DataTable.Columns.Count - 2
                            sw.Write(Encriptar(DataTable.Rows(nfila)(columna).ToString) & "|")
                        Next
                        sw.Write(Encriptar(DataTable.Rows(nfila)(DataTable.Columns.Count - 1).ToString) & Environment.NewLine)

                    Next

                    For columna = 0 To DataTable.Columns.Count - 2
                        sw.Write(Encriptar(DataTable.Rows(DataTable.Rows.Count - 1)(columna).ToString()) & "|")
                    Next

                    sw.Write(Encriptar(DataTable.Rows(DataTable.Rows.Count - 1)(DataTable.Columns.Count - 1).ToString))

                End Using

            Else
                ' The delete must come first, because CrearDirectorioConexiones writes the header
                ' only when the file does not exist.
                File.Delete(Dir_ConexApp)
                CrearDirectorioConexiones()
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al guardar Tabla en TxT_Conex", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Returns Nothing when the file is absent, or after showing the message when parsing fails.
    ''' Otherwise the first line gives the column names and each later line gives one row.
    ''' </summary>
    Public Function MostrarConexiones() As DataTable

        Try
            Dim contenido As String = String.Empty
            Dim _dataTable As New DataTable

            If File.Exists(Dir_ConexApp) Then
                contenido = File.ReadAllText(Dir_ConexApp)
            Else
                Return Nothing
            End If

            ' Splits only on the exact Environment.NewLine sequence, which is what
            ' GuardarTablaEnTxT writes.
            Dim rows As String() = contenido.Split(New String() {Environment.NewLine}, StringSplitOptions.None)


            ' Obtener los nombres de las columnas del encabezado.  
            For i As Integer = 0 To rows(0).Split("|"c).Length - 1
                ' Fields are split on "|" before decoding, so this format depends on encoded
                ' values never containing "|" or a newline.
                Dim columnName As String = Desencriptar(rows(0).Split("|"c)(i))
                _dataTable.Columns.Add(columnName)
            Next

            ' Obtener las filas de datos.  
            For i As Integer = 1 To rows.Length - 1
                Dim dr As DataRow = _dataTable.NewRow()
                ' A line with fewer fields than the header leaves the remaining columns DBNull. A
                ' line with more fields throws, and the handler below then returns Nothing for the
                ' whole file.
                For j As Integer = 0 To rows(i).Split("|"c).Length - 1
                    If j <= _dataTable.Columns.Count - 1 Then
                        dr(j) = Desencriptar(rows(i).Split("|"c)(j))
                    Else
                        Throw New Exception("El número de columnas en fila " & i _
                                    & "es mayor que la cantidad de columnas en el encabezado.")
                    End If
                Next

                _dataTable.Rows.Add(dr)
            Next

            Return _dataTable

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al mostrar conexiones", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Keeps only NORRENO rows whose CadConex equals Cadena. ToTable copies the result into a new
    ''' table, so edits to it never reach the file.
    ''' </summary>
    Public Function MostrarConeXActiva(ByVal Cadena As String) As DataTable

        Try

            Dim dtView As DataView = New DataView(MostrarConexiones())
            dtView.RowFilter = "CadConex ='" & Cadena & "' AND App='NORRENO'"
            Return dtView.ToTable

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al mostrar conexión activa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Rows keep file order, so CadConexDLL's use of Rows(0) means the first active row in the
    ''' file.
    ''' </summary>
    Public Function MostrarConexEstatus1() As DataTable

        Try

            Dim dtView As DataView = New DataView(MostrarConexiones())
            dtView.RowFilter = "Status ='1' AND App='NORRENO'"
            Return dtView.ToTable


        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al mostrar conexión activa", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Renames every NORRENO row on this instance that points at master.
    ''' </summary>
    Public Sub ModificarEmpConex()

        Try

            Dim dt As DataTable = MostrarConexiones()
            Dim indice As Integer = 0

            For Each colum As DataColumn In dt.Columns
                If colum.ColumnName = "Descrip" Then
                    indice = dt.Columns.IndexOf(colum)
                End If
            Next

            ' Every NORRENO row on the instance typed in Form2 with catalog master gets the new
            ' Descrip, whatever its user or password.
            Dim conf As DataRow() = dt.Select("DesIstan='" & Form2.TextBox1.Text & "' AND DesBD='master' AND App='NORRENO'")
            For Each x As DataRow In conf
                x.SetField(Of String)(indice, Form2.TextBox5.Text)
            Next

            GuardarTablaEnTxT(dt)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al modificar Nombre de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Public Sub BorrarConexion()

        Try

            ' For each selected grid row, the file is read again, that row's NORRENO entries are
            ' removed and the file is saved. Each deletion therefore starts from the previous
            ' save.
            If Form3.Conexiones.SelectedRows.Count > 0 Then

                Dim SelCad As String

                For AA As Integer = 0 To Form3.Conexiones.Rows.Count - 1
                    If Form3.Conexiones.Rows(AA).Selected = True Then
                        SelCad = Convert.ToString(Form3.Conexiones.Rows(AA).Cells("CadConex").Value)
                        Dim dt As DataTable = MostrarConexiones()
                        Dim conf As DataRow() = dt.Select("CadConex ='" & SelCad.Replace("'", "''") & "' AND App='NORRENO'")
                        For Each x As DataRow In conf
                            dt.Rows.Remove(x)
                        Next

                        dt.AcceptChanges()
                        ' When this removes the last row, GuardarTablaEnTxT turns the file back
                        ' into the header alone.
                        GuardarTablaEnTxT(dt)
                    End If
                Next
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al eliminar registro de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Public Sub ResetVersion()

        Conexion1()

        Dim SQL As String
        ' Dots are dropped before the conversion, so "1.2.3" becomes 123. This runs outside the
        ' Try, so a non-numeric version throws to the caller.
        Dim IdVersNum As Integer = CInt(Replace(IdVersion, ".", ""))

        ' With no WHERE clause, every BASINSTAL row gets the running version minus one. From
        ' "1.2.3", all rows get 122, so ActualizarVersion then returns "SI" on every station.
        SQL = "USE NORRENO 
    UPDATE BASINSTAL SET IdVersion=" & IdVersNum - 1

        Dim cmd As SqlCommand = New SqlCommand(SQL, cnn)

        Try

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al hacer reset versión", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If

        End Try

    End Sub

    Public Sub CrearTablaInstalaciones()

        Conexion1()

        Dim SQL As String

        ' The table is created only when missing. The ALTER covers a table that predates the
        ' IdVersion column, and DEFAULT 0 gives existing rows a value so NOT NULL can hold.
        SQL = "USE NORRENO 
                 IF OBJECT_ID (N'dbo.BASINSTAL', N'U') IS NULL
                 CREATE TABLE BASINSTAL(
                 CodPC INT IDENTITY(1,1) PRIMARY KEY NOT NULL, 
                 Estacion VARCHAR(60), 
                 IP VARCHAR(40),
				 EsServidor INT,
                 Estatus INT,
                 IdVersion INT)
IF NOT EXISTS (SELECT * FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMN_NAME='IdVersion' AND TABLE_NAME ='BASINSTAL')
    ALTER TABLE BASINSTAL ADD IdVersion INT DEFAULT((0)) NOT NULL;"

        Dim cmd As SqlCommand = New SqlCommand(SQL, cnn)

        Try

            cmd.ExecuteNonQuery()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al Crear Tabla de AmpsInstal", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Creates database NORRENO and every table the program and the service use. Each call only
    ''' adds what is missing, so it is safe to repeat.
    ''' </summary>
    Public Sub CrearTablas()
        ' The database must come first, because every later script begins with USE NORRENO.
        CrearBaseDatos()
        CrearTablaInstalaciones()
        CrearTablaConfig()
        CrearTablaFTP()
        CrearTablaBasesDatosBack()
        CrearTablaTareasPendientes()
        CrearTablaEmail()
    End Sub

    ''' <summary>
    ''' BASEMAIL holds the one row (IDEmail=1) of mail settings that Email_Installer.MostrarConfEmail
    ''' reads.
    ''' </summary>
    Public Sub CrearTablaEmail()

        Conexion1()

        ' Creates the table only when it is missing. Nothing here inserts the IDEmail=1 row.
        Dim SQL As String = "USE NORRENO
                 IF OBJECT_ID (N'dbo.BASEMAIL', N'U') IS NULL
                 CREATE TABLE BASEMAIL(
                 IDEmail     INT PRIMARY KEY NOT NULL,
                 IMailHost   VARCHAR(100),
                 IMailPort   VARCHAR(10),
                 IMailUser   VARCHAR(100),
                 IMailPwd    VARCHAR(200),
                 IMailSender VARCHAR(100),
                 IMailBody   VARCHAR(MAX),
                 IMailDest1  VARCHAR(100),
                 IMailDest2  VARCHAR(100),
                 IMailDest3  VARCHAR(100),
                 TipoEmail   VARCHAR(1))"

        Dim cmd As SqlCommand = New SqlCommand(SQL, cnn)

        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Crear Tabla BASEMAIL", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Sub

    Public Function NombreServSQL() As String

        Try
            Conexion1()

            Dim Servidor As String = ""

            ' SERVERPROPERTY('MachineName') gives the name of the host machine of the SQL Server
            ' instance. The method returns "" when no row comes back and Nothing after an error.
            Dim SQL As String = "SELECT SERVERPROPERTY('MachineName') AS Servidor"

            Dim cmd As New SqlClient.SqlCommand(SQL, cnn)
            Dim rdo As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If rdo.Read Then Servidor = rdo("Servidor").ToString

            Return Servidor

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error comprobando nombre de servidor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If

        End Try

    End Function

    Public Function IDServSQL() As String

        Try

            Conexion1()
            Dim dt As New DataTable

            ' Runs a plain query on master. The result is uppercased below, so it is read from the
            ' msdb row's service_broker_guid.
            cmd = New SqlCommand("USE master
                                  SELECT * FROM sys.databases")

            cmd.Connection = cnn

            ' For a SELECT, ExecuteNonQuery returns -1, which converts to True, so the Fill branch
            ' runs and the query is executed a second time.
            If cmd.ExecuteNonQuery Then
                Using ds As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(ds)
                        dt = ds
                    End Using
                End Using
            Else
                dt = Nothing
            End If

            Dim IdServ As String
            IdServ = ""
            If dt.Rows.Count > 0 Then
                ' When no row is named msdb, Rows(0) throws, and the handler returns Nothing.
                dt = New DataView(dt) With {.RowFilter = "name ='msdb'"}.ToTable
                IdServ = UCase(dt.Rows(0)("service_broker_guid").ToString())

            End If

            Return IdServ

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error comprobando servidor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If

        End Try

    End Function

    Public Sub InsertarRegInstal()

        Dim IdVersNum As Integer = CInt(Replace(IdVersion, ".", ""))
        Dim SQL As String

        ' Runs before Conexion1 because NombreServSQL opens and then closes cnn itself. Calling it
        ' after the open would leave the MERGE below with a closed connection.
        Dim NomServ As String = NombreServSQL()


        Conexion1()

        ' EsServidor is '1' only when the server machine name equals Estacion exactly. Estacion
        ' holds at most ten characters, so a 12-character server name running on this same machine
        ' still gives '0'. The MERGE keys on Estacion: an existing row gets the new IP, Estatus 1
        ' and the version, while a new row is inserted with Estatus 0.
        SQL = "USE NORRENO
				  DECLARE @NOMSERV AS VARCHAR(40)
				  DECLARE @NOMESTA AS VARCHAR(40)
				  DECLARE @ESSERVID AS VARCHAR(1)
				  SET @NOMESTA= @PESTACION
				  SET @NOMSERV= @PNOMSERV
				  IF @NOMSERV=@NOMESTA 
				  BEGIN
				  SET @ESSERVID='1'
				  END
				  ELSE
				  BEGIN
				  SET @ESSERVID='0'
				  END;
                  MERGE BASINSTAL
                  USING (SELECT @NOMESTA AS Estacion) AS SRC ON SRC.Estacion = BASINSTAL.Estacion
                  WHEN MATCHED THEN
                  UPDATE SET IP = @PIPUPD, Estatus = '1', EsServidor=@ESSERVID,IdVersion=" & IdVersNum & " 
                  WHEN NOT MATCHED THEN
                  INSERT (Estacion,IP,EsServidor,Estatus,IdVersion) VALUES (@NOMESTA,@PIPINS,@ESSERVID,'0'," & IdVersNum & ");"

        Dim cmd As SqlCommand = New SqlCommand(SQL, cnn)
        cmd.Parameters.AddWithValue("@PESTACION", If(Estacion, ""))
        cmd.Parameters.AddWithValue("@PNOMSERV", If(NomServ, ""))
        ' MiIp is called once for each parameter. If() sends "" when it returns Nothing.
        cmd.Parameters.AddWithValue("@PIPUPD", If(Email_Installer.MiIp(), ""))
        cmd.Parameters.AddWithValue("@PIPINS", If(Email_Installer.MiIp(), ""))

        Try

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al Insertar Instalación", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If

        End Try

    End Sub

    Public Function MostrarInstal(ByVal Estacion_F As String) As DataTable

        Try

            Conexion1()

            cmd = New SqlCommand("USE NORRENO
                                  SELECT * FROM BASINSTAL Where Estacion=@Estacion")

            cmd.Parameters.AddWithValue("@Estacion", If(Estacion_F, ""))
            cmd.Connection = cnn

            ' As in IDServSQL, the -1 from a SELECT converts to True, so the table is always
            ' filled. Filtering uses the parameter, not concatenated text.
            If cmd.ExecuteNonQuery Then
                Using ds As New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(ds)
                        Return ds
                    End Using
                End Using
            Else
                Return Nothing
            End If

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error al Mostrar Instal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        Finally
            If cnn.State = ConnectionState.Open Then
                cnn.Close()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Compares the running version with the one stored for this station. "SI" means the running
    ''' version is newer or the station has no row, "Sup" means the stored version is newer, "NO"
    ''' means they are equal, and "ERROR|" plus the message means an exception occurred. For
    ''' example, "1.0.5" gives 105 against a stored 104, so the result is "SI". Because dots are
    ''' removed, "1.10" and "1.1.0" both give 110 and count as equal.
    ''' </summary>
    Public Function ActualizarVersion() As String

        Try

            Dim Mensaje As String = "SI"
            Dim IdVersNew As Integer = CInt(Replace(IdVersion, ".", ""))
            Dim IdVersOld As Integer

            Dim dt As DataTable = MostrarInstal(Estacion)

            If dt.Rows.Count > 0 Then

                IdVersOld = CInt(dt.Rows(0)("IdVersion").ToString())
                If IdVersNew > IdVersOld Then
                    Mensaje = "SI"
                ElseIf IdVersNew < IdVersOld Then
                    Mensaje = "Sup"
                    MsgBox("Existe una Versión Superior instalada debe actualizar este ejecutable!", vbInformation + vbOKOnly)
                ElseIf IdVersNew = IdVersOld Then
                    Mensaje = "NO"
                End If

            End If

            Return Mensaje

        Catch ex As Exception

            Return "ERROR|" & ex.Message

        End Try

    End Function

    ''' <summary>
    ''' Takes the first active NORRENO row, stores its company and country in settings, and connects
    ''' to its database to confirm that NORRENO exists there. The resulting string, or Nothing when
    ''' the file, the active row or the database is missing, replaces ConxSQL1 and the saved setting
    ''' that Conexion1 uses. On an exception both are left unchanged.
    ''' </summary>
    Public Function CadConexDLL() As String

        Dim CadConex As String = ""

        Try

            Dim BaseDatos As String
            Dim Instancia As String
            Dim Usuario As String
            Dim Pass As String
            Dim Empresa As String
            Dim Pais As String

            If File.Exists(Dir_ConexApp) Then

                Dim ConexEst1 As DataTable = MostrarConexEstatus1()

                If ConexEst1.Rows.Count = 0 Then
                    CadConex = Nothing
                Else

                    Instancia = ConexEst1.Rows(0)("DesIstan").ToString()
                    BaseDatos = ConexEst1.Rows(0)("DesBD").ToString()
                    Usuario = ConexEst1.Rows(0)("Usuario").ToString()
                    Pass = ConexEst1.Rows(0)("Pass").ToString()
                    Empresa = ConexEst1.Rows(0)("Descrip").ToString()
                    Pais = ConexEst1.Rows(0)("Pais").ToString()
                    My.Settings.EmpAct = Empresa
                    My.Settings.PaisAct = Pais
                    PaisAct = Pais
                    My.Settings.Save()

                    ' Rebuilt from the row's own fields instead of its stored CadConex. The
                    ' catalog comes from DesBD, which InsertarRegConex always sets to master.
                    CadConex = "Data Source=" & Instancia & "; initial catalog = " & BaseDatos & "; user id =" & Usuario & "; password =" & Pass
                    Dim cnnX As New SqlConnection
                    cnnX.ConnectionString = CadConex
                    cnnX.Open()
                    Dim SQL As String

                    ' The check runs on the profile's own server. When NORRENO is absent there,
                    ' the string is replaced with Nothing below.
                    SQL = "USE MASTER
                                         SELECT NAME FROM sysdatabases WHERE (name = 'NORRENO')"

                    Dim cmdX As SqlCommand = New SqlCommand(SQL, cnnX)
                    Dim dr As SqlDataReader = cmdX.ExecuteReader

                    If dr.Read Then
                        CadConex = CadConex
                    Else
                        CadConex = Nothing
                    End If
                    cnnX.Close()

                End If

            Else
                CadConex = Nothing
            End If

            ' Every later Conexion1 call, including those in CrearTablas, connects with this
            ' value.
            ConxSQL1 = CadConex
            My.Settings.ConxSQL = CadConex
            My.Settings.Save()

            Return CadConex

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Error Actualizando Cadena Conex.dll", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing

        End Try

    End Function

End Module
