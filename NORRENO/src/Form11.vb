Imports System.Configuration.Install
Imports System.ServiceProcess

''' <summary>
''' Installs, starts, stops and uninstalls the NORRENO service (ProjectInstaller's name) and shows
''' its state. A service manager that cannot be reached shows its message, not a crash.
''' </summary>
Public Class Form11

    ''' <summary>
    ''' The path is built from the application's own folder, so install and uninstall expect
    ''' ServiceNORRENO.exe to sit beside this program.
    ''' </summary>
    Private RutaServicio As String = Application.StartupPath & "\ServiceNORRENO.exe"

    Private Sub Form11_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Estadoserv(Label1)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' InstallHelper takes command-line style arguments; passing only the path installs that
        ' assembly.
        AccionServicio(Sub() ManagedInstallerClass.InstallHelper({RutaServicio}))
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        AccionServicio(Sub()
                           ' Start asks the service manager to start the service and returns
                           ' without waiting for it to be running.
                           Using Servicio As New ServiceController("NORRENO")
                               Servicio.Start()
                           End Using
                       End Sub)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        AccionServicio(Sub()
                           Using Servicio As New ServiceController("NORRENO")
                               ' Stop likewise returns without waiting for the service to reach
                               ' the stopped state.
                               Servicio.Stop()
                           End Using
                       End Sub)
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' The "/u" switch makes InstallHelper uninstall the same assembly.
        AccionServicio(Sub() ManagedInstallerClass.InstallHelper({"/u", RutaServicio}))
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every button action runs through here, so any exception is reported in one message box.
    ''' </summary>
    Private Sub AccionServicio(ByVal Accion As Action)
        Try
            Accion()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error en servicio NORRENO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after the Try block, so Label1 is refreshed whether the action succeeded or failed.
        Estadoserv(Label1)
    End Sub

End Class
