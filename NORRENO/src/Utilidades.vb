Imports System.IO
Imports System.ServiceProcess

''' <summary>
''' Helpers of the main window: version folders, working folders, the task grid and the state of the
''' NORRENO service.
''' </summary>
Module Utilidades

    ''' <summary>
    ''' Removes the NORRENO_V_nnn folders under Directorio whose number is lower than IdVersion
    ''' ("1.0.6" is 106).
    ''' </summary>
    Public Sub Eliminar_Directorios_Versiones_Ant()
        Try
            If Not Directory.Exists(Directorio) Then Exit Sub
            Dim VersionAct As Integer = CInt(Replace(IdVersion, ".", ""))
            For Each Carpeta As String In Directory.GetDirectories(Directorio, "NORRENO_V_*")
                Dim Numero As String = Path.GetFileName(Carpeta).Substring(10)
                If IsNumeric(Numero) AndAlso CInt(Numero) < VersionAct Then
                    My.Computer.FileSystem.DeleteDirectory(Carpeta, FileIO.DeleteDirectoryOption.DeleteAllContents)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error al eliminar versiones anteriores", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub CrearDirectorios()
        My.Computer.FileSystem.CreateDirectory(Directorio)
        My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\LogTareas")
    End Sub

    ''' <summary>
    ''' Adds the image column "Stat" that shows each task's status.
    ''' </summary>
    Public Sub InsertarColumnImagen_DGV(ByVal DataGrid As DataGridView)
        Dim Columna As New DataGridViewImageColumn With {.Name = "Stat", .HeaderText = "", .Width = 30,
                                                         .ImageLayout = DataGridViewImageCellLayout.Zoom}
        DataGrid.Columns.Add(Columna)
    End Sub

    ''' <summary>
    ''' Shows the state of the NORRENO service in the label.
    ''' </summary>
    Public Sub Estadoserv(ByVal Etiqueta As Label)
        Try
            Using Servicio As New ServiceController("NORRENO")
                Select Case Servicio.Status
                    Case ServiceControllerStatus.Running
                        Etiqueta.Text = "Servicio iniciado"
                    Case ServiceControllerStatus.Stopped
                        Etiqueta.Text = "Servicio detenido"
                    Case ServiceControllerStatus.Paused
                        Etiqueta.Text = "Servicio en pausa"
                    Case Else
                        Etiqueta.Text = "Servicio " & Servicio.Status.ToString
                End Select
            End Using
        Catch ex As InvalidOperationException
            Etiqueta.Text = "Servicio no instalado"
        Catch ex As Exception
            Etiqueta.Text = "Servicio no disponible"
        End Try
    End Sub

    ''' <summary>
    ''' Turns on or off every button of the container and of the containers inside it.
    ''' </summary>
    Public Sub ApagPrendButton(ByVal Contenedor As Control, ByVal Activo As Boolean)
        For Each Ctrl As Control In Contenedor.Controls
            If TypeOf Ctrl Is Button Then Ctrl.Enabled = Activo
            ApagPrendButton(Ctrl, Activo)
        Next
    End Sub

    ''' <summary>
    ''' Selects the first row whose cell in the column holds the value.
    ''' </summary>
    Public Sub PosicionarFilaDG_1(ByVal Columna As String, ByVal Valor As String, ByVal DataGrid As DataGridView)
        For Each Fila As DataGridViewRow In DataGrid.Rows
            If CStr(Fila.Cells(Columna).FormattedValue) = Valor Then
                DataGrid.CurrentCell = Fila.Cells(Columna)
                Fila.Selected = True
                Exit For
            End If
        Next
    End Sub

End Module
