Imports System.Data.SqlClient

''' <summary>
''' Backup configuration: a new one when CodBas is "", otherwise the one named by CodBas. Saves
''' BASCONF, BASBD and BASFTP and creates the backup procedure on the chosen SQL Server.
''' </summary>
Public Class Form5

    Private Sub Form5_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The default instance may be shown again, so every field starts empty.
        For Each c As Control In Panel1.Controls
            If TypeOf c Is TextBox Then c.Text = ""
            If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = False
        Next
        ' These defaults apply to a new configuration; NumericUpDown1 is saved as CadaMin and
        ' NumericUpDown2 as EliminaDias.
        RadioButton1.Checked = True
        DateTimePicker1.Value = Today
        NumericUpDown1.Value = 60
        NumericUpDown2.Value = 7
        ListBox1.Items.Clear()
        CheckedListBox1.Items.Clear()
        ' Saving writes BASCONF, BASBD and BASFTP under the code in TextBox1, so locking it during
        ' an edit keeps the rows from being saved under a different code.
        TextBox1.ReadOnly = (CodBas <> "")
        If CodBas = "" Then Exit Sub

        Dim dt As DataTable = MostrarBASCONF(CodBas)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            Dim r As DataRow = dt.Rows(0)
            TextBox1.Text = r("CodBas").ToString
            TextBox2.Text = r("Descrip").ToString
            TextBox3.Text = r("Ruta1").ToString
            TextBox4.Text = r("Ruta2").ToString
            TextBox5.Text = r("Ruta3").ToString
            TextBox6.Text = r("Ruta4").ToString
            ' Flags are stored as "1"/"0" strings, and any value other than "1", including an
            ' empty one, leaves the box unchecked.
            CheckBox1.Checked = r("SoloComp").ToString = "1"
            CheckBox9.Checked = r("EsFTP").ToString = "1"
            RadioButton1.Checked = r("EsDiario").ToString = "1"
            RadioButton2.Checked = r("EsTiempo").ToString = "1"
            ' Dias and Cols are paired by index, so CheckBox2 goes with EsLunes and CheckBox8 with
            ' EsDomingo, in the same order Button1_Click writes them.
            Dim Dias() As CheckBox = {CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox7, CheckBox8}
            Dim Cols() As String = {"EsLunes", "EsMartes", "EsMiercoles", "EsJueves", "EsViernes", "EsSabado", "EsDomingo"}
            For i As Integer = 0 To 6
                Dias(i).Checked = r(Cols(i)).ToString = "1"
            Next
            Dim Hora As TimeSpan
            ' HoraD is saved as "HH:mm:ss", so "19:30:00" becomes today at 19:30; text that cannot
            ' be parsed leaves today at midnight from the reset above.
            If TimeSpan.TryParse(r("HoraD").ToString, Hora) Then DateTimePicker1.Value = Today.Add(Hora)
            NumericUpDown1.Value = Val(r("CadaMin").ToString)
            NumericUpDown2.Value = Val(r("EliminaDias").ToString)
            TextBox11.Text = r("DBServer").ToString
            TextBox12.Text = r("DBUser").ToString
            ' Desencriptar returns Nothing for bad data, and assigning Nothing to Text leaves the
            ' box empty.
            TextBox13.Text = Encriptacion.Desencriptar(r("DBPasword").ToString)
        End If

        Dim ftp As DataTable = MostrarDatosFTP(CodBas)
        If ftp IsNot Nothing AndAlso ftp.Rows.Count > 0 Then
            TextBox7.Text = ftp.Rows(0)("Servidor").ToString
            TextBox8.Text = ftp.Rows(0)("Usuario").ToString
            TextBox9.Text = Encriptacion.Desencriptar(ftp.Rows(0)("Pass").ToString)
            TextBox10.Text = ftp.Rows(0)("Carpeta").ToString
        End If

        ' The server's list first, then the saved databases checked (added when not listed).
        If ConxSQL2 <> "" Then ListarBases()
        Dim bd As DataTable = MostrarDatosBD(CodBas)
        If bd IsNot Nothing Then
            For Each r As DataRow In bd.Rows
                ' IndexOf returns -1 for a saved database that the server did not list. Add
                ' returns the new index, so SetItemChecked works in both cases; a saved "Ventas"
                ' missing from the list is appended and checked.
                Dim i As Integer = CheckedListBox1.Items.IndexOf(r("NameBD").ToString)
                If i < 0 Then i = CheckedListBox1.Items.Add(r("NameBD").ToString)
                CheckedListBox1.SetItemChecked(i, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the user databases of the server in ConxSQL2; the connection is closed after.
    ''' </summary>
    Private Sub ListarBases()
        ' The list is cleared before connecting, so a failed connection leaves it empty, with the
        ' reason in MENSERROR.
        CheckedListBox1.Items.Clear()
        If Not Conexion2() Then Exit Sub
        Try
            Dim Sistema() As String = {"master", "tempdb", "model", "msdb"}
            Dim rd As SqlDataReader = New SqlCommand("SELECT name FROM sys.databases ORDER BY name", cnn).ExecuteReader()
            While rd.Read()
                Dim n As String = rd("name").ToString
                ' The name is lower-cased before the lookup, so "Master" is excluded just like
                ' "master".
                If Array.IndexOf(Sistema, n.ToLower) < 0 Then CheckedListBox1.Items.Add(n)
            End While
            rd.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al listar bases de datos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closing in Finally releases the shared cnn even when the query fails.
            cnn.Close()
        End Try
    End Sub

    Private Function CadenaSQL() As String
        ' The connection targets master, so it works whichever user databases exist. The password
        ' goes into the string exactly as typed.
        Return "Data Source=" + TextBox11.Text + "; initial catalog = master; user id =" + TextBox12.Text + "; password =" + TextBox13.Text
    End Function

    Private Function Bandera(ByVal Valor As Boolean) As String
        Return If(Valor, "1", "0")
    End Function

    'Guardar
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Cod As String = Trim(TextBox1.Text)
        ' Trim makes a code or description made only of spaces count as missing.
        If Cod = "" Or Trim(TextBox2.Text) = "" Then
            MsgBox("Debe indicar el código y la descripción", vbExclamation)
            Exit Sub
        End If

        Dim dt As New DataTable
        ' Rows.Add fills columns by position, so these 23 names must stay in the same order as the
        ' 23 values passed below.
        For Each n As String In ("CodBas,Descrip,SoloComp,Ruta1,Ruta2,Ruta3,Ruta4,EsFTP,EsDiario,EsLunes,EsMartes,EsMiercoles," &
                                 "EsJueves,EsViernes,EsSabado,EsDomingo,HoraD,EsTiempo,CadaMin,EliminaDias,DBServer,DBUser,DBPasword").Split(","c)
            dt.Columns.Add(n)
        Next
        ' The time is written with the invariant culture, so 7:30 PM becomes "19:30:00", the
        ' format the load parses. The password is encrypted with Encriptar, which Desencriptar
        ' reverses when the form loads.
        dt.Rows.Add(Cod, TextBox2.Text, Bandera(CheckBox1.Checked), TextBox3.Text, TextBox4.Text, TextBox5.Text, TextBox6.Text,
                    Bandera(CheckBox9.Checked), Bandera(RadioButton1.Checked), Bandera(CheckBox2.Checked), Bandera(CheckBox3.Checked), Bandera(CheckBox4.Checked),
                    Bandera(CheckBox5.Checked), Bandera(CheckBox6.Checked), Bandera(CheckBox7.Checked), Bandera(CheckBox8.Checked),
                    DateTimePicker1.Value.ToString("HH:mm:ss", Globalization.CultureInfo.InvariantCulture), Bandera(RadioButton2.Checked),
                    CInt(NumericUpDown1.Value), CInt(NumericUpDown2.Value), TextBox11.Text, TextBox12.Text, Encriptacion.Encriptar(TextBox13.Text))
        GuardarConfig(dt)

        Dim dtBD As New DataTable
        dtBD.Columns.Add("NameBD")
        dtBD.Columns.Add("DBServer")
        ' Only checked databases are saved, each paired with the server in TextBox11.
        For Each n As Object In CheckedListBox1.CheckedItems
            dtBD.Rows.Add(n.ToString, TextBox11.Text)
        Next
        GuardarBD(Cod, dtBD)

        Dim dtFTP As New DataTable
        For Each n As String In {"Server", "User", "Pass", "Carpeta"}
            dtFTP.Columns.Add(n)
        Next
        ' The FTP password is encrypted here and decrypted with Desencriptar when the form loads.
        dtFTP.Rows.Add(TextBox7.Text, TextBox8.Text, Encriptacion.Encriptar(TextBox9.Text), TextBox10.Text)
        GuardarFTP(Cod, dtFTP)

        ' The backup procedure lives on the configuration's own server.
        If Trim(TextBox11.Text) <> "" Then
            ' ConxSQL2 is shared state that Form5_Load also reads, so opening the form again lists
            ' this server's databases.
            ConxSQL2 = CadenaSQL()
            BorrarProcRespaldo()
            CrearProcRespaldo()
        End If
        Me.Close()
    End Sub

    'Cancelar
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    'Probar FTP
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' The test uses the values as typed, even before they are saved.
        BAS_FTP.ConectarFTP(TextBox7.Text, TextBox8.Text, TextBox9.Text, TextBox10.Text, ListBox1)
    End Sub

    'Conectar al servidor SQL
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' ListarBases clears the list, so any databases checked from the saved configuration have
        ' to be checked again.
        ConxSQL2 = CadenaSQL()
        ListarBases()
    End Sub
End Class
