Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports NORRENO

''' <summary>
''' What needs no server: the start behind the expiry check, the licence code (Form7) and the
''' rules of the encrypted connection file.
''' </summary>
<Collection("NORRENO")>
Public Class InicioTests
    Inherits Escenario

    <Fact>
    Public Sub Inicio_CreaCarpetas_BorraVersionesAnteriores_YSeDetienePorVencimiento()
        ' The two version folders are created before Form1 starts: only the one that does not
        ' match IdVersion "1.0.6" may be removed.
        Directory.CreateDirectory(Path.Combine(Conex.Directorio, "NORRENO_V_105"))
        Directory.CreateDirectory(Path.Combine(Conex.Directorio, "NORRENO_V_106"))
        Using D As New Dialogos()
            Dim Ventana As New Form1()
            Ventana.Show()
            ' Dialogos answers the expiry message box, and pending messages are pumped before
            ' checking that the window has closed itself.
            Application.DoEvents()
            Assert.True(Ventana.IsDisposed)
            Assert.Contains("Esta versión esta vencida", D.Todo)
        End Using
        Assert.False(Directory.Exists(Path.Combine(Conex.Directorio, "NORRENO_V_105")))
        Assert.True(Directory.Exists(Path.Combine(Conex.Directorio, "NORRENO_V_106")))
        ' Start-up must still create the task-log folder, even though the expiry check then stops
        ' the program.
        Assert.True(Directory.Exists(Application.StartupPath & "\LogTareas"))
    End Sub

    <Fact>
    Public Sub Licencia_SeisTicsDanCodigoDeLaFormaDocumentada_YSeGuarda()
        Dim Ventana As New Form7()
        Ventana.Show()
        ' The first click starts the sequence; Timer1 is then stopped so that only the six ticks
        ' below count.
        Llamar(Ventana, "Button1_Click")
        Ventana.Timer1.Stop()
        For i As Integer = 1 To 6
            Llamar(Ventana, "Timer1_Tick")
        Next
        ' After six ticks the second click must save a code built from four two-digit groups, each
        ' with an optional letter, plus a four-digit B group, and then close the form.
        Llamar(Ventana, "Button1_Click")
        Assert.Matches("^FA\d\d[A-Z]?-UM\d\d[A-Z]?-LD\d\d[A-Z]?-LH\d\d[A-Z]?-B\d{4}$", NORRENO.My.Settings.LicenClient)
        Assert.True(Ventana.IsDisposed)
    End Sub

    <Fact>
    Public Sub ArchivoDeConexiones_CabeceraYFilasSeLeen_UnaSolaActiva_SoloFilasNORRENO()
        ' A new connection file has the header's nine columns but no rows, and the header names
        ' must not appear in its raw text.
        Conex.CrearDirectorioConexiones()
        Dim Tabla As DataTable = Conex.MostrarConexiones()
        Assert.Equal("Descrip|DesIstan|DesBD|Usuario|Pass|CadConex|Pais|App|Status",
                     String.Join("|", Tabla.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
        Assert.Empty(Tabla.Rows)
        Assert.DoesNotContain("Descrip", File.ReadAllText(Conex.Dir_ConexApp))
        ' Three rows are written: one for another application and two NORRENO rows, of which only
        ' Uno is active.
        Tabla.Rows.Add("Otra", "srv", "master", "u", "p", "cad-syncro", "VE", "SYNCRO", "1")
        Tabla.Rows.Add("Uno", "srv", "master", "u", "p", "cad-1", "VE", "NORRENO", "1")
        Tabla.Rows.Add("Dos", "srv", "master", "u", "p", "cad-2", "VE", "NORRENO", "0")
        Conex.GuardarTablaEnTxT(Tabla)

        ' Activating cad-2 must turn Dos on and Uno off while leaving the SYNCRO row as it was,
        ' giving the statuses 1, 0 and 1 in file order.
        Conex.CambiarStatusConexActual("cad-2")

        Dim Leida As DataTable = Conex.MostrarConexiones()
        Assert.Equal({"1", "0", "1"}, Leida.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Status"))).ToArray())
        ' Otra also has status 1, yet the active connection must be Dos, so MostrarConexEstatus1
        ' looks only at NORRENO rows.
        Assert.Equal("Dos", Conex.MostrarConexEstatus1().Rows(0)("Descrip"))
    End Sub

End Class
