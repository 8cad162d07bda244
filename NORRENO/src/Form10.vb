''' <summary>
''' Brings the NORRENO database up to the tables of this version and registers this station with
''' the new IdVersion. BotonPres stays "" when closed without updating, and Form1 then closes.
''' </summary>
Public Class Form10

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Conex.CrearTablas()
        Conex.InsertarRegInstal()
        BotonPres = "Actualizar"
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
