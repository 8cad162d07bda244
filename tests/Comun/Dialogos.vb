Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Test helper: while it lives, answers every message box shown on this thread with the given
''' result and keeps its caption and text, so code that asks or reports through MsgBox runs on.
''' </summary>
Public Class Dialogos
    Implements IDisposable

    Public ReadOnly Mensajes As New List(Of String)
    ''' <summary>
    ''' Called once for any other modal form, to press its buttons.
    ''' </summary>
    Public AlMostrar As Action(Of Form)
    Private ReadOnly Vistos As New List(Of Form)
    Private WithEvents Reloj As New Timer With {.Interval = 50}
    Private ReadOnly Respuesta As DialogResult

    Public Sub New(Optional Respuesta As DialogResult = DialogResult.Yes)
        Me.Respuesta = Respuesta
        Reloj.Start()
    End Sub

    Public ReadOnly Property Todo As String
        Get
            Return String.Join(vbLf, Mensajes)
        End Get
    End Property

    Private Sub Reloj_Tick(sender As Object, e As EventArgs) Handles Reloj.Tick
        For Each Forma As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Forma.GetType().Name = "MessageBoxForm" AndAlso Forma.DialogResult = DialogResult.None Then
                Dim Textos = From Campo In Forma.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance)
                             Where Campo.FieldType Is GetType(String) Select CStr(Campo.GetValue(Forma))
                Mensajes.Add(Forma.Text & ": " & String.Join(" ", Textos))
                Forma.DialogResult = Respuesta
            ElseIf Forma.Modal AndAlso AlMostrar IsNot Nothing AndAlso Not Vistos.Contains(Forma) Then
                Vistos.Add(Forma)
                AlMostrar(Forma)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Reloj.Dispose()
    End Sub
End Class
