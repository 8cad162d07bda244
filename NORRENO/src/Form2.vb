''' <summary>
''' First connection: connects to master on the instance typed, creates database NORRENO and its
''' tables, records the connection as the active one in the encrypted file and registers this
''' station. A failed connection shows the server's message and changes nothing.
''' </summary>
Public Class Form2

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Cadena As String = "Data Source=" & TextBox1.Text & "; initial catalog = master; user id =" & TextBox3.Text & "; password =" & TextBox4.Text

        ConxSQL1 = Cadena
        If Not Conexion1() Then
            ConxSQL1 = My.Settings.ConxSQL
            Exit Sub
        End If
        cnn.Close()

        Conex.CrearTablas()
        CrearDirectorioConexiones()

        Dim Activa As DataTable = MostrarConeXActiva(Cadena)
        If Activa IsNot Nothing AndAlso Activa.Rows.Count > 0 Then
            CambiarStatusConexActual(Cadena)
            ModificarEmpConex()
        Else
            InsertarRegConex()
        End If

        CadConexDLL()
        InsertarRegInstal()
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Form3.ShowDialog()
        Form3.Close()
    End Sub

End Class
