''' <summary>
''' Splash form that starts Timer1 on load and closes itself on the thirtieth tick, resetting its
''' counter S.
''' </summary>
Public Class Bienvenida

    Private S As Integer

    Private Sub Bienvenida_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        S = S + 1
        If S = 30 Then
            Me.Close()
            S = 0
        End If
    End Sub

End Class
