' Opens SQL Server connections in the shared cnn field and finds the connection string to use in
' an encrypted file. MostrarConexiones reads the file at Dir_ConexApp and decrypts each
' pipe-separated field with Encriptacion.Desencriptar: the first line gives the column names and
' each later line gives a row. MostrarConexEstatus1 keeps only rows with Status '1' and App
' 'NORRENO'. CadConexDLL builds a string from the first of those rows and stores it in ConxSQL1
' and the saved settings, which Conexion1 then uses. On failure these functions return False or
' Nothing and leave the reason in MENSERROR, which they clear on success.
Imports System.Data.SqlClient

Module Conex


    ''' <summary>
    ''' ThreadStatic gives each thread its own copy; Conexion1 and Conexion2 replace cnn without
    ''' closing the previous one, so callers close it when they are done.
    ''' </summary>
    <ThreadStatic> Public cmd As New SqlCommand
    <ThreadStatic> Public cnn As New SqlClient.SqlConnection
    Public ConxSQL2 As String
    Public conx As String
    ''' <summary>
    ''' Starts from the saved setting, which CadConexDLL overwrites in memory and on disk.
    ''' </summary>
    Public ConxSQL1 As String = My.Settings.ConxSQL

    Public Directorio As String = "C:\SOLDANEX"
    Public Dir_ConexApp As String = Directorio & "\ConexApp.dll"
    ''' <summary>
    ''' Keeps the first 10 characters of the machine name, so "WORKSTATION-01" becomes "WORKSTATIO";
    ''' shorter names are kept whole.
    ''' </summary>
    Public Estacion As String = Trim(Mid(My.Computer.Name, 1, 10))
    Public Txt_Conex As String
    Public MENSERROR As String

    ''' <summary>
    ''' On success cnn is open; on failure cnn holds an unopened connection and MENSERROR holds the
    ''' message.
    ''' </summary>
    Function Conexion1() As Boolean
        Try
            cnn = New SqlClient.SqlConnection(ConxSQL1)
            cnn.Open()
            MENSERROR = ""
            Return True
        Catch ex As Exception
            MENSERROR = "Error al Conectar Base de Datos" & vbNewLine & ex.Message
            Return False
        End Try
    End Function

    Function Conexion2() As Boolean
        Try
            cnn = New SqlClient.SqlConnection(ConxSQL2)
            cnn.Open()
            MENSERROR = ""
            Return True
        Catch ex As Exception
            MENSERROR = "Error al Conectar Base de Datos" & vbNewLine & ex.Message
            Return False
        End Try
    End Function

    Function MostrarConexiones() As DataTable

        Try
            Dim TextoBD As String = String.Empty
            Dim DTConexiones As New DataTable

            If IO.File.Exists(Dir_ConexApp) Then
                TextoBD = System.IO.File.ReadAllText(Dir_ConexApp)
            Else
                Return Nothing
            End If

            Dim texto As String() = TextoBD.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

            For i As Integer = 0 To texto(0).Split("|").Length - 1
                Dim NomColumna As String = Encriptacion.Desencriptar(texto(0).Split("|")(i))
                DTConexiones.Columns.Add(NomColumna)
            Next

            For x As Integer = 1 To texto.Length - 1

                Dim row As DataRow = DTConexiones.NewRow()

                For i As Integer = 0 To texto(x).Split("|").Length - 1

                    Dim Descifrado As String = Encriptacion.Desencriptar(texto(x).Split("|")(i))

                    ' A row shorter than the header leaves its last columns empty. A longer row,
                    ' such as 4 fields under a 3-field header, reaches i=3 and throws, so the
                    ' whole load returns Nothing.
                    If i <= DTConexiones.Columns.Count - 1 Then
                        row(i) = Descifrado
                    Else
                        Throw New Exception("El número de columnas en fila " & x & "es mayor que la cantidad de columnas en el encabezado.")
                    End If
                Next
                DTConexiones.Rows.Add(row)

            Next

            MENSERROR = ""
            Return DTConexiones

        Catch ex As Exception
            MENSERROR = "Error al mostrar conexiones" & vbNewLine & ex.Message
            Return Nothing
        End Try

    End Function

    Function MostrarConexEstatus1() As DataTable

        Try
            Dim Conexiones As DataTable = MostrarConexiones()
            If Conexiones Is Nothing Then Return Nothing ' MENSERROR keeps the loader's reason

            Dim DV As New DataView(Conexiones)
            ' Values are compared as text, so Status must decrypt to exactly "1".
            DV.RowFilter = "Status ='1' AND App='NORRENO'"

            Dim DT As DataTable = DV.ToTable
            MENSERROR = ""
            Return DT

        Catch ex As Exception
            MENSERROR = "Error al mostrar conexión activa" & vbNewLine & ex.Message
            Return Nothing
        End Try

    End Function

    Function CadConexDLL() As String

        Dim cadconex As String = ""

        Try

            If IO.File.Exists(Dir_ConexApp) Then

                Dim DT As DataTable = MostrarConexEstatus1()
                If DT Is Nothing Then Return Nothing ' MENSERROR keeps the reason; ConxSQL1 keeps the last string read

                ' No active entry gives Nothing, and Nothing is still written to ConxSQL1 and the
                ' settings below.
                If DT.Rows.Count = 0 Then
                    cadconex = Nothing
                Else

                    ' If several rows are active, only the first one is used.
                    Dim DESISTAN As String = DT.Rows.Item(0).Item("DesIstan").ToString
                    Dim DESBD As String = DT.Rows.Item(0).Item("DesBD").ToString
                    Dim USUARIO As String = DT.Rows.Item(0).Item("Usuario").ToString
                    Dim PASS As String = DT.Rows.Item(0).Item("Pass").ToString
                    Dim DESCRIP As String = DT.Rows.Item(0).Item("Descrip").ToString

                    ' For example, DesIstan "SRV01" and DesBD "NORRENO" give "Data Source=SRV01;
                    ' initial catalog = NORRENO; user id =...; password =...".
                    cadconex = "Data Source=" & DESISTAN & "; initial catalog = " & DESBD & "; user id =" & USUARIO & "; password =" & PASS
                End If

            Else
                cadconex = Nothing
            End If

            ConxSQL1 = cadconex

            My.Settings.ConxSQL = cadconex
            ' Saving makes the new string the starting value of ConxSQL1 the next time the program
            ' runs.
            My.Settings.Save()

            MENSERROR = ""

            Return cadconex

        Catch ex As Exception
            MENSERROR = "Error Actualizando Cadena Conex.dll" & vbNewLine & ex.Message
            Return Nothing
        End Try

    End Function

End Module
