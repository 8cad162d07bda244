Imports System.Reflection

''' <summary>
''' Test helper: each test runs in a fresh working folder, where the program's "C:\SOLDANEX..."
''' names are files and folders of that literal name, with the settings cleared.
''' </summary>
Public MustInherit Class Escenario
    Implements IDisposable

    Protected ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "norreno-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Anterior As String = Environment.CurrentDirectory

    Protected Sub New()
        Directory.CreateDirectory(Carpeta)
        Environment.CurrentDirectory = Carpeta
        NORRENO.My.Settings.ConxSQL = ""
        NORRENO.Conex.ConxSQL1 = ""
    End Sub

    ''' <summary>
    ''' Calls a handler of a form as the window would.
    ''' </summary>
    Protected Shared Sub Llamar(Objeto As Object, Nombre As String)
        Objeto.GetType().GetMethod(Nombre, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Objeto, {Objeto, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Anterior
    End Sub
End Class
