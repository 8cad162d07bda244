Imports System.Globalization
Imports System.IO
Imports System.Threading

''' <summary>
''' Helpers shared by the service and NORRENO: regional format, the run log kept in memory and
''' saved to LogTareas, file sizes and the network check that guards the FTP calls.
''' </summary>
Module Utilitarios

    ''' <summary>
    ''' Path of the last log saved by GuardarLog, attached to the mail after a run.
    ''' </summary>
    Public RutaLog As String
    Private LogTexto As String = ""

    ''' <summary>
    ''' Spanish names for days and months, with "." as decimal separator. Set as the default of every
    ''' thread too, because the timers run on pool threads.
    ''' </summary>
    Public Sub Configuracion_Regional_Personalizado()
        Dim Cultura As CultureInfo = CType(New CultureInfo("es-ES").Clone(), CultureInfo)
        Cultura.NumberFormat.NumberDecimalSeparator = "."
        Cultura.NumberFormat.NumberGroupSeparator = ","
        Thread.CurrentThread.CurrentCulture = Cultura
        CultureInfo.DefaultThreadCurrentCulture = Cultura
    End Sub

    Public Sub LogStatusSync(ByRef Cadena_F As String)
        If Cadena_F <> "" Then
            LogTexto = LogTexto + Cadena_F + vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Writes the collected log to LogTareas, under the name the log clean-up matches, and empties
    ''' it.
    ''' </summary>
    Public Sub GuardarLog()
        If LogTexto <> "" Then
            Dim Ruta As String = My.Application.Info.DirectoryPath & "\LogTareas"
            My.Computer.FileSystem.CreateDirectory(Ruta)
            RutaLog = Ruta & "\Ult_Tarea_" & Format(Now, "dd-MM-yyyy_hh-mm-ss") & ".txt"
            File.WriteAllText(RutaLog, LogTexto)
            LogTexto = ""
        End If
    End Sub

    ''' <summary>
    ''' Size of the file in "KB" (the unit its callers ask for), bytes otherwise, e.g. "12.50 KB".
    ''' </summary>
    Public Function ObtenerSizeArchivo(ByVal Ruta_F As String, ByVal Unidad_F As String) As String
        Dim Divisor As Double = If(Unidad_F = "KB", 1024, 1)
        Return Format(New FileInfo(Ruta_F).Length / Divisor, "0.00") & " " & Unidad_F
    End Function

    ''' <summary>
    ''' True when this machine has a network connection up; the FTP servers may be on the local
    ''' network, so no public site is asked.
    ''' </summary>
    Public Function ConexionInternet() As Boolean
        Return Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

End Module
