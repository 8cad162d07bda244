''' <summary>
''' Asks which tasks Form1.Button5 deletes: BotonPres "Seleccion" for the selected rows, "Todo"
''' for all of them, and "" when cancelled.
''' </summary>
Public Class Form9

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        BotonPres = "Seleccion"
        Me.Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        BotonPres = "Todo"
        Me.Close()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        BotonPres = ""
        Me.Close()
    End Sub

End Class
