Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Actualizador
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The Actualizador without and with internet. Each test runs in a fresh working folder, where the program's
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

    ' Without internet, with the built NORRENO, in the README's layout: the version folders in /SOLDANEX (here a link to
    ' the test's folder), and in the working folder "C:\SOLDANEX\" (where the Actualizador lists them),
    ' "C:\SOLDANEX" (NORRENO's Directorio) and "C:/SOLDANEX" (where Mono's child looks for the exe) linked to
    ' it, with MONO_PATH at the version folder for NORRENO's libraries.
    <Fact>
    Sub SinInternet_ArrancaElNORRENOLocalYCierra()
        Dim Versiones = Dir & "/SOLDANEX"
        Dim Nueva = Versiones & "/NORRENO_V_107"
        Directory.CreateDirectory(Nueva)
        Dim Compilado = Path.GetDirectoryName(GetType(ActualizadorTests).Assembly.Location) & "/../../../../../NORRENO/src/bin/Debug/net48"
        For Each Archivo In Directory.GetFiles(Compilado)
            File.Copy(Archivo, Nueva & "/" & Path.GetFileName(Archivo))
        Next
        Directory.Delete(Dir & "/C:\SOLDANEX\", True)
        Directory.CreateDirectory(Dir & "/C:")
        unlink("/SOLDANEX")
        Assert.True(symlink(Versiones, "/SOLDANEX") = 0, "cannot create the link /SOLDANEX")
        For Each Enlace In {"C:\SOLDANEX\", "C:\SOLDANEX", "C:/SOLDANEX"}
            symlink("/SOLDANEX", Dir & "/" & Enlace)
        Next
        Dim Proxy = WebRequest.DefaultWebProxy
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:9") ' no internet, wherever this runs
        Environment.SetEnvironmentVariable("MONO_PATH", "/SOLDANEX/NORRENO_V_107")
        Dim Pid As String = Nothing
        Try
            F.Actualizar()
            ' An older version, made once the Actualizador has chosen (Linux lists folders in no fixed
            ' order): NORRENO's start removes it, which shows that it ran.
            Directory.CreateDirectory(Versiones & "/NORRENO_V_105")
            SpinWait.SpinUntil(Function()
                                   Pid = Directory.GetDirectories("/proc").Select(Function(D) Path.GetFileName(D)).FirstOrDefault(
                                       Function(N) IsNumeric(N) AndAlso LeerCmdline(N).Contains("C:\SOLDANEX\NORRENO_V_107\NORRENO.exe"))
                                   Return Pid IsNot Nothing
                               End Function, 10000)
            Assert.True(Pid IsNot Nothing, "NORRENO.exe was not started")
            Assert.True(F.IsDisposed, "the form did not close")
            Assert.True(SpinWait.SpinUntil(Function() Not Directory.Exists(Versiones & "/NORRENO_V_105"), 60000), "NORRENO did not reach its start")
        Finally
            If Pid IsNot Nothing Then Process.Start("kill", Pid).WaitForExit()
            If Directory.Exists(Dir & "\LogTareas") Then Directory.Delete(Dir & "\LogTareas", True) ' NORRENO's StartupPath & "\LogTareas"
            Environment.SetEnvironmentVariable("MONO_PATH", Nothing)
            WebRequest.DefaultWebProxy = Proxy
            unlink("/SOLDANEX")
        End Try
    End Sub

    Shared Function LeerCmdline(Pid As String) As String
        Try
            Return File.ReadAllText("/proc/" & Pid & "/cmdline")
        Catch
            Return ""
        End Try
    End Function

    ' With internet, the download part, against pyftpdlib on loopback, in the order Actualizar joins the steps.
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

    ' Without internet, through the window's own start (Load, then BackgroundWorker1): every text of the update is set on the
    ' window's thread.
    <Fact>
    Sub Inicio_ActualizaEnElHiloDeLaVentana()
        Dim Ventana As Form1 = Nothing, Ajenos As Integer = 0, Fin As New ManualResetEventSlim
        Dim Hilo As New Thread(Sub()
                                   Ventana = New Form1()
                                   AddHandler Ventana.Texto2.TextChanged, Sub()
                                                                              If Ventana.InvokeRequired Then Ajenos += 1
                                                                              If Not Ventana.Texto2.Text.EndsWith(". . .") Then Fin.Set() ' not a step: the error
                                                                          End Sub
                                   Application.Run(Ventana)
                               End Sub)
        SitioPublico.Conectado = False
        Hilo.SetApartmentState(ApartmentState.STA)
        Hilo.Start()
        ' No internet, and no version is installed in /SOLDANEX here: the local start fails and the window shows why.
        Assert.True(Fin.Wait(20000), "the update did not end")
        Ventana.Invoke(New MethodInvoker(AddressOf Ventana.Close))
        Hilo.Join()
        Assert.Equal(0, Ajenos)
    End Sub

    ' With internet, through Actualizar, with the public site answering: when the download fails, the window shows the
    ' error and no shortcut is made. Here the Linux path check refuses "C:\SOLDANEX\NORRENO_V_107\" (see README).
    <Fact>
    Sub ConInternet_DescargaFallida_MuestraElErrorYNoCreaAcceso()
        Directory.CreateDirectory(CarpetaRaizFTP & "/" & Path.GetFileName(Dir) & "/NORRENO/NORRENO_V_107")
        Campo("Servidor").SetValue(F, ServidorFTP & "/" & Path.GetFileName(Dir) & "/NORRENO/")
        Campo("Usuario").SetValue(F, UsuarioFTP)
        Campo("Password").SetValue(F, ClaveFTP)
        SitioPublico.Conectado = True
        Try
            Using D As New Dialogos()
                F.Actualizar()
                Assert.Contains("Existe una actualización de NORRENO V_107", D.Todo)
            End Using
        Finally
            SitioPublico.Conectado = False
        End Try
        Assert.StartsWith("Error descargando archivos", F.Texto2.Text)
        Assert.False(File.Exists("C:\Users\" & Environment.UserName & "\Desktop\NORRENO.lnk"), "shortcut made to a missing program")
    End Sub

    ''' <summary>
    ''' Test helper: the public site that ConexionInternet asks, answering only while Conectado.
    ''' </summary>
    Class SitioPublico
        Inherits WebRequest
        Implements IWebRequestCreate
        Public Shared Conectado As Boolean
        Shared ReadOnly Registrado As Boolean = WebRequest.RegisterPrefix("https://www.google.com/", New SitioPublico())

        Function Create(Uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Return Me
        End Function

        Overrides Function GetResponse() As WebResponse
            If Not Conectado Then Throw New WebException("sin internet")
            Return New Respuesta()
        End Function

        Class Respuesta
            Inherits WebResponse
            Overrides Sub Close()
            End Sub
        End Class
    End Class

    ' The rules both starts rest on: the version is the number in the folder name, and the local folder is
    ' found by its name, not cut out of the path.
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
