Imports System.Reflection
Imports System.Windows.Forms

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
        NORRENO.Conex.IdVersion = "1.0.6"
    End Sub

    ''' <summary>
    ''' Calls a handler of a form as the window would.
    ''' </summary>
    Protected Shared Sub Llamar(Objeto As Object, Nombre As String)
        Objeto.GetType().GetMethod(Nombre, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Objeto, {Objeto, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' The first connection, through Form2 with the given password, answering any message.
    ''' </summary>
    Protected Shared Function PrimeraConexion(Clave As String) As Dialogos
        Dim D As New Dialogos()
        Dim Ventana As NORRENO.Form2 = NORRENO.My.MyProject.Forms.Form2
        Ventana.TextBox1.Text = Instancia
        Ventana.TextBox3.Text = UsuarioSQL
        Ventana.TextBox4.Text = Clave
        Ventana.TextBox5.Text = "Empresa Prueba"
        Ventana.ComboBox1.Text = "Venezuela"
        Llamar(Ventana, "Button1_Click")
        D.Dispose()
        Return D
    End Function

    ''' <summary>
    ''' Connected, with NORRENO's tables emptied, as a fresh installation.
    ''' </summary>
    Protected Shared Sub Conectar()
        Assert.Empty(PrimeraConexion(ClaveSQL).Mensajes)
        Consultar("USE NORRENO DELETE FROM BASCONF; DELETE FROM BASBD; DELETE FROM BASFTP; DELETE FROM BASTAREAS; DELETE FROM BASEMAIL; SELECT 1")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = Anterior
    End Sub
End Class
