' Shows the connections returned by Conex.MostrarConexiones in the Conexiones grid, and lets the
' user pick one or delete one. Picking a row, by double-click or Button3, copies its description,
' instance, user, password and country into Form2's controls and closes this form. Deleting asks
' for confirmation, then calls Conex.BorrarConexion and reloads the grid from MostrarConexiones.
Imports MySql.Data.MySqlClient
Imports License
Public Class Form3
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The headers and widths below are set by position, so they depend on the column order of
        ' the table MostrarConexiones returns. Columns 3 to 6 are hidden from view but stay in
        ' each row.
        Conexiones.DataSource = Conex.MostrarConexiones()
        Conexiones.Columns(0).HeaderText = "Descripcion"
        Conexiones.Columns(1).HeaderText = "Instancia"
        Conexiones.Columns(2).HeaderText = "Base de datos"
        Conexiones.Columns(7).HeaderText = "App"
        Conexiones.Columns(8).HeaderText = "Status"
        Conexiones.Columns(3).Visible = False
        Conexiones.Columns(4).Visible = False
        Conexiones.Columns(5).Visible = False
        Conexiones.Columns(6).Visible = False
        Conexiones.Columns(0).Width = 240
        Conexiones.Columns(1).Width = 130
        Conexiones.Columns(2).Width = 130
        Conexiones.Columns(7).Width = 100
        Conexiones.Columns(8).Width = 40
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Conexiones_DoubleClick(sender As Object, e As EventArgs) Handles Conexiones.DoubleClick
        ' Cells are read by column name rather than by position. The form closes only when the
        ' grid has at least one row.
        Dim Row As DataGridViewRow = Conexiones.CurrentRow
        If Conexiones.Rows.Count > 0 Then
            Form2.TextBox5.Text = Row.Cells("Descrip").FormattedValue
            Form2.TextBox1.Text = Row.Cells("DesIstan").FormattedValue
            Form2.TextBox3.Text = Row.Cells("Usuario").FormattedValue
            Form2.TextBox4.Text = Row.Cells("Pass").FormattedValue
            Form2.ComboBox1.Text = Row.Cells("Pais").FormattedValue

            Me.Close()
        End If

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim Row As DataGridViewRow = Conexiones.CurrentRow
        If Conexiones.Rows.Count > 0 Then
            ' Only rows with App "NORRENO", the ones BorrarConexion removes, can be deleted; other
            ' rows are ignored without a message.
            If CStr(Row.Cells("App").FormattedValue) = "NORRENO" Then
                ' The beep sounds before the confirmation prompt.
                Beep()
                If MsgBox("Esta Seguro que desea Borrar esta Conexión", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "ALERTA") = MsgBoxResult.Yes Then
                    Conex.BorrarConexion()
                    Conexiones.DataSource = Conex.MostrarConexiones()
                End If
                ' This reload runs whichever answer is given, so a declined prompt still refreshes
                ' the list.
                Conexiones.DataSource = Conex.MostrarConexiones()
            End If

        End If


    End Sub
    ''' <summary>
    ''' Does the same copy as the double-click handler, so any change to the fields filled in Form2
    ''' must be made in both places.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim Row As DataGridViewRow = Conexiones.CurrentRow
        If Conexiones.Rows.Count > 0 Then
            Form2.TextBox5.Text = Row.Cells("Descrip").FormattedValue
            Form2.TextBox1.Text = Row.Cells("DesIstan").FormattedValue
            Form2.TextBox3.Text = Row.Cells("Usuario").FormattedValue
            Form2.TextBox4.Text = Row.Cells("Pass").FormattedValue
            Form2.ComboBox1.Text = Row.Cells("Pais").FormattedValue
            Me.Close()

        End If
    End Sub

    Private ReadOnly FuenteCeldas As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)

    Private Sub Conexiones_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles Conexiones.CellFormatting
        ' Runs for every painted cell, so this 8 pt font, made once, replaces the designer's 8.25 pt styles.
        e.CellStyle.Font = FuenteCeldas
    End Sub

End Class
