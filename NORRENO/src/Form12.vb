Imports System.Data.SqlClient

''' <summary>
''' Mail settings: the BASEMAIL row IDEmail=1 that the service reads with MostrarConfEmail. The
''' password is kept with EncTo64.
''' </summary>
Public Class Form12

    Private Sub Form12_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Email_Installer.MostrarConfEmail()
        With Email_Installer.DatEmail
            TextBox1.Text = .IMailHost
            TextBox2.Text = .IMailPort
            TextBox3.Text = .IMailUser
            TextBox4.Text = .IMailPwd
            TextBox5.Text = .IMailSender
            TextBox6.Text = .IMailBody
            TextBox7.Text = .IMailDest1
            TextBox8.Text = .IMailDest2
            TextBox9.Text = .IMailDest3
            ' TipoEmail "1" or "2" selects that same index, so "2" selects item 2, while any other
            ' value, such as "", "3" or a null column, falls back to index 0.
            ComboBox1.SelectedIndex = If(.TipoEmail = "1" Or .TipoEmail = "2", CInt(.TipoEmail), 0)
        End With
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Conexion1 replaces the shared cnn, which the command built below then uses.
        Conexion1()

        ' MERGE keeps a single row keyed IDEmail = 1: it updates that row when it exists and
        ' inserts it otherwise, so saving repeatedly never adds a second row. USE NORRENO points
        ' the statement at that database whatever catalog the connection string names.
        Dim SQL As String = "USE NORRENO
                 MERGE BASEMAIL A
                 USING (SELECT 1 AS IDEmail) AS B ON B.IDEmail = A.IDEmail
                 WHEN MATCHED THEN
                 UPDATE SET IMailHost=@IMailHost,IMailPort=@IMailPort,IMailUser=@IMailUser,IMailPwd=@IMailPwd,IMailSender=@IMailSender,
                            IMailBody=@IMailBody,IMailDest1=@IMailDest1,IMailDest2=@IMailDest2,IMailDest3=@IMailDest3,TipoEmail=@TipoEmail
                 WHEN NOT MATCHED THEN
                 INSERT (IDEmail,IMailHost,IMailPort,IMailUser,IMailPwd,IMailSender,IMailBody,IMailDest1,IMailDest2,IMailDest3,TipoEmail)
                 VALUES (1,@IMailHost,@IMailPort,@IMailUser,@IMailPwd,@IMailSender,@IMailBody,@IMailDest1,@IMailDest2,@IMailDest3,@TipoEmail);"
        Dim cms As New SqlCommand(SQL, cnn)
        cms.Parameters.AddWithValue("@IMailHost", TextBox1.Text)
        cms.Parameters.AddWithValue("@IMailPort", TextBox2.Text)
        cms.Parameters.AddWithValue("@IMailUser", TextBox3.Text)
        ' Stored as the Base64 of the text's ASCII bytes, with no key; for example "abc" is saved
        ' as "YWJj".
        cms.Parameters.AddWithValue("@IMailPwd", EncTo64(TextBox4.Text))
        cms.Parameters.AddWithValue("@IMailSender", TextBox5.Text)
        cms.Parameters.AddWithValue("@IMailBody", TextBox6.Text)
        cms.Parameters.AddWithValue("@IMailDest1", TextBox7.Text)
        cms.Parameters.AddWithValue("@IMailDest2", TextBox8.Text)
        cms.Parameters.AddWithValue("@IMailDest3", TextBox9.Text)
        ' SelectedIndex is -1 when nothing is chosen, and Math.Max turns that into "0".
        cms.Parameters.AddWithValue("@TipoEmail", CStr(Math.Max(ComboBox1.SelectedIndex, 0)))

        Try
            cms.ExecuteNonQuery()
            ' The form closes only after a successful save; on an error it stays open with the
            ' typed values so the user can retry.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al guardar BASEMAIL", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If cnn.State = ConnectionState.Open Then cnn.Close()
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
