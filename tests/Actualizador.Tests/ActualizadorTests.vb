Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports Actualizador
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Jobs 19 and 20 of the Actualizador. Each test runs in a fresh working folder, where the program's
' "C:\SOLDANEX\..." paths are folders and files of those literal names (Linux).
Public Class ActualizadorTests
    Implements IDisposable

    ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "actualizador-" & Guid.NewGuid().ToString("N"))
    ReadOnly Antes As String = Environment.CurrentDirectory
    ReadOnly F As Form1

    Sub New()
        Directory.CreateDirectory(Dir & "/C:\SOLDANEX\/NORRENO_V_106")
        Environment.CurrentDirectory = Dir
        F = New Form1()
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        F.Dispose()
        Environment.CurrentDirectory = Antes
        Directory.Delete(Dir, True)
    End Sub

    Function Campo(Nombre As String) As FieldInfo
        Return GetType(Form1).GetField(Nombre, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    Function Privado(Nombre As String) As Object
        Return GetType(Form1).GetMethod(Nombre, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, Nothing)
    End Function

    Declare Function symlink Lib "libc" (Destino As String, Enlace As String) As Integer
    Declare Function unlink Lib "libc" (Ruta As String) As Integer
    Declare Function chmod Lib "libc" (Ruta As String, Modo As Integer) As Integer

    ' Job 19. Mono starts "C:\SOLDANEX\NORRENO_V_106\NORRENO.exe" as /SOLDANEX/NORRENO_V_106/NORRENO.exe (drive
    ' letter dropped, "\" turned), so for this test /SOLDANEX links to the working folder's "C:\SOLDANEX\".
    <Fact>
    Sub SinInternet_ArrancaLaVersionLocalYCierra()
        Dim Exe = Dir & "/C:\SOLDANEX\/NORRENO_V_106/NORRENO.exe", Marca = Dir & "/arrancado"
        File.WriteAllText(Exe, "#!/bin/sh" & vbLf & "touch '" & Marca & "'" & vbLf)
        chmod(Exe, &O755)
        unlink("/SOLDANEX")
        Assert.True(symlink(Dir & "/C:\SOLDANEX\", "/SOLDANEX") = 0, "cannot create the link /SOLDANEX")
        Dim Proxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9") ' no internet, wherever this runs
        Try
            F.Actualizar()
            SpinWait.SpinUntil(Function() File.Exists(Marca), 10000)
        Finally
            WebRequest.DefaultWebProxy = Proxy
            unlink("/SOLDANEX")
        End Try
        Assert.True(File.Exists(Marca), "NORRENO.exe was not started")
        Assert.True(F.IsDisposed, "the form did not close")
    End Sub

    ' Job 20, its download part, against pyftpdlib on loopback, in the order Actualizar joins the steps.
    <Fact>
    Sub ConInternet_DescargaCopiaCreaAccesoYLog()
        Dim Web = Dir & "/ftp/NORRENO/NORRENO_V_107/", Loc = "C:\SOLDANEX\NORRENO_V_106\"
        Directory.CreateDirectory(Web)
        For Each N In {"NORRENO.exe", "config.xml", "nuevo.dll"}
            File.WriteAllText(Web & N, "web")
            File.WriteAllText(Loc & N, "local")
        Next
        File.Delete(Loc & "nuevo.dll")
        Directory.CreateDirectory(Loc & "/Reportes")
        File.WriteAllText(Loc & "/Reportes/r.rpt", "r")

        Dim L As New TcpListener(IPAddress.Loopback, 0)
        L.Start()
        Dim Puerto = CType(L.LocalEndpoint, IPEndPoint).Port
        L.Stop()
        Dim Srv = Process.Start(New ProcessStartInfo("/usr/bin/python3",
            $"-m pyftpdlib -i 127.0.0.1 -p {Puerto} -d ""{Dir}/ftp"" -u u -P p") With
            {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        Try
            Srv.BeginErrorReadLine()
            Srv.BeginOutputReadLine()
            Assert.True(SpinWait.SpinUntil(Function()
                                               Try
                                                   Using C As New TcpClient("127.0.0.1", Puerto) : Return True : End Using
                                               Catch
                                                   Thread.Sleep(100) : Return False
                                               End Try
                                           End Function, 10000), "FTP server did not start")
            Dim Servidor = $"ftp://127.0.0.1:{Puerto}/NORRENO/"
            Campo("Servidor").SetValue(F, Servidor)
            Campo("Usuario").SetValue(F, "u")
            Campo("Password").SetValue(F, "p")

            Assert.Equal("", Privado("NombreCarpetaFTP"))
            Dim DirWeb As String = Campo("DirWeb").GetValue(F)
            Assert.Equal("NORRENO_V_107", DirWeb)
            Assert.Equal("", Privado("NombreCarpetaSOLDANEX"))
            ' RutaDes joined with "/" at its end: RutaDentroDe checks it with Path.DirectorySeparatorChar.
            Dim RutaDes = "C:\SOLDANEX\/" & DirWeb & "/"
            Assert.Equal("", F.CargarArchivos(Servidor & DirWeb & "/", "C:\SOLDANEX\" & Campo("DirLoc").GetValue(F) & "\", RutaDes))
            Assert.Equal("web", File.ReadAllText(RutaDes & "nuevo.dll"))
            Assert.Equal("web", File.ReadAllText(RutaDes & "NORRENO.exe"))
            Assert.Equal("local", File.ReadAllText(RutaDes & "config.xml"))
            Assert.True(File.Exists(RutaDes & "\Reportes/r.rpt"))

            Assert.Equal("", F.CrearAccesoD(RutaDes))
            Assert.Contains("TargetPath=" & RutaDes & "NORRENO.exe",
                            File.ReadAllLines("C:\Users\" & Environment.UserName & "\Desktop\NORRENO.lnk"))
            F.GuardarLog(RutaDes)
            Assert.Contains("Accesos directo creado", File.ReadAllText(RutaDes & "LogAactualizacion.txt"))
        Finally
            Srv.Kill()
        End Try
    End Sub

    ' The rules both jobs rest on: the version is the number in the folder name, and the local folder is
    ' found by its name (the slip once cut it with Mid(foundDir, 8, ...)).
    <Fact>
    Sub Version_EsElNumeroDelNombreDeCarpeta()
        Assert.Equal(107, F.ExtraerNumerosCadena("NORRENO_V_107"))
    End Sub

    <Fact>
    Sub CarpetaLocal_EsElNombreDeLaCarpeta()
        Directory.CreateDirectory("C:\SOLDANEX\/Otros")
        Assert.Equal("", Privado("NombreCarpetaSOLDANEX"))
        Assert.Equal("NORRENO_V_106", Campo("DirLoc").GetValue(F))
    End Sub
End Class
