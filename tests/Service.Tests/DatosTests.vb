Imports System.IO.Compression
Imports ServiceNORRENO

''' <summary>The data modules the service compiles, on the SQL Server replacement.</summary>
Public Class DatosTests
    Inherits Base

    <Fact>
    Public Sub CadConexDLL_toma_la_fila_activa_del_archivo_cifrado()
        ' The expected string keeps the exact spacing and catalog of the Status 1 row, built from
        ' the plain values that were encrypted into the file.
        Assert.Equal("Data Source=" & Instancia & "; initial catalog = NORRENO; user id =" & UsuarioSQL & "; password =" & ClaveSQL, Conex.CadConexDLL())
        ' ConxSQL1 is evaluated before the call, so this checks that the value stored by the
        ' constructor's earlier load equals a fresh result.
        Assert.Equal(Conex.ConxSQL1, Conex.CadConexDLL())
    End Sub

    <Fact>
    Public Sub Tablas_creadas_dos_veces_guardan_su_forma()
        ' Only the four tables built by the Crear* subs are listed; Base creates BASEMAIL itself.
        Dim Forma = "USE NORRENO SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME IN ('BASCONF','BASBD','BASFTP','BASTAREAS')"
        ' Pairs are sorted, so the comparison ignores the order in which the server returns
        ' columns.
        Dim Antes = Sql(Forma).Rows.Cast(Of DataRow).Select(Function(R) R(0) & "." & R(1)).OrderBy(Function(S) S).ToList()
        Using D As New Dialogos()
            CrearTablas()
            SinMensajes(D)
        End Using
        Assert.Equal(Antes, Sql(Forma).Rows.Cast(Of DataRow).Select(Function(R) R(0) & "." & R(1)).OrderBy(Function(S) S).ToList())
        ' 24 + 3 + 5 + 22 = 54 columns across the four tables, which guards against an empty
        ' schema making both lists trivially equal.
        Assert.Equal(24 + 3 + 5 + 22, Antes.Count)
    End Sub

    <Fact>
    Public Sub Configuraciones_con_su_FTP_bases_y_borrado()
        Using D As New Dialogos()
            BAS_CONFIG.GuardarConfig(Configuracion("A"))
            ' The creation date is read after the first save, so the assert below proves the later
            ' save of "A" kept it.
            Dim Fecha = Sql("USE NORRENO SELECT FechaC FROM BASCONF").Rows(0)(0)
            ' Saving the same CodBas again updates the existing row: the asserts expect one row
            ' for A with Descrip "Semanal".
            BAS_CONFIG.GuardarConfig(Configuracion("A", Sub(R) R("Descrip") = "Semanal"))
            BAS_CONFIG.GuardarConfig(Configuracion("B"))
            Dim Ftp As New DataTable
            For Each Col In {"Server", "User", "Pass", "Carpeta"} : Ftp.Columns.Add(Col) : Next
            Ftp.Rows.Add("ftp://viejo", "u", "p", "c")
            BAS_FTP.GuardarFTP("A", Ftp)
            Ftp.Rows(0)(0) = ServidorFTP
            ' The second save for A replaces the first, leaving a single BASFTP row that holds
            ' ServidorFTP.
            BAS_FTP.GuardarFTP("A", Ftp)
            Dim Bds As New DataTable
            Bds.Columns.Add("NameBD") : Bds.Columns.Add("DBServer")
            Bds.Rows.Add("Uno", Instancia) : Bds.Rows.Add("Dos", Instancia)
            BasesDatos.GuardarBD("A", Bds)
            Bds.Rows.RemoveAt(0)
            ' Saving A's list again without "Uno" replaces the stored list, so only "Dos" remains
            ' for A.
            BasesDatos.GuardarBD("A", Bds)
            BasesDatos.GuardarBD("B", Bds)

            Dim Una = BAS_CONFIG.MostrarBASCONF("A")
            Assert.Equal(1, Una.Rows.Count)
            Assert.Equal("Semanal", Una.Rows(0)("Descrip"))
            Assert.Equal(Fecha, Sql("USE NORRENO SELECT FechaC FROM BASCONF WHERE CodBas='A'").Rows(0)(0))
            Assert.Equal(ServidorFTP, Una.Rows(0)("ServerFTP"))
            Assert.Equal(1, Sql("USE NORRENO SELECT * FROM BASFTP").Rows.Count)
            Dim Todas = BAS_CONFIG.MostrarBASCONF()
            Assert.Equal({"A", "B"}, Todas.Rows.Cast(Of DataRow).Select(Function(R) R("CodBas").ToString).OrderBy(Function(S) S))
            ' B has no FTP row, yet MostrarBASCONF still lists it, with a null ServerFTP.
            Assert.True(IsDBNull(Todas.Select("CodBas='B'")(0)("ServerFTP")))
            Assert.Equal({"Dos"}, BasesDatos.MostrarDatosBD("A").Rows.Cast(Of DataRow).Select(Function(R) R("NameBD").ToString))

            BAS_TAREAS.InsertarTarea(Tarea("Dos", Sub(R) R("CodBas") = "A"))
            BAS_TAREAS.InsertarTarea(Tarea("Dos", Sub(R) R("CodBas") = "B"))
            ' Removes A's config, A's database rows and A's tasks, while B's rows stay. The assert
            ' after this shows A's BASFTP row is still present.
            BAS_CONFIG.BorrarConfig("A")
            Assert.Equal({"B"}, BAS_CONFIG.MostrarBASCONF().Rows.Cast(Of DataRow).Select(Function(R) R("CodBas").ToString))
            Assert.Equal(1, BasesDatos.MostrarDatosBD().Rows.Count)
            Assert.Equal("B", Tareas().Rows(0)("CodBas"))
            Assert.Equal(1, Tareas().Rows.Count)
            Assert.Equal(1, BAS_FTP.MostrarDatosFTP("A").Rows.Count)
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub Tareas_recientes_primero_estatus_comentario_y_borrado()
        Using D As New Dialogos()
            BAS_TAREAS.InsertarTarea(Tarea("Uno"))
            BAS_TAREAS.InsertarTarea(Tarea("Dos"))
            Dim Lista = BAS_TAREAS.MostrarBASTAREAS()
            ' The listing puts the most recent task first, so "Dos" comes before "Uno".
            Assert.Equal({"Dos", "Uno"}, Lista.Rows.Cast(Of DataRow).Select(Function(R) R("DeesBD").ToString))
            Assert.Equal(0, CInt(Lista.Rows(0)("Estatus")))
            Dim Cod = Lista.Rows(0)("CodTarea").ToString
            ' Estatus 1 to 4 map to Nombres(E - 1). For example, E = 4 gives "Estatus modificado a
            ' Error", and the stored Estatus becomes 4.
            Dim Nombres = {"Realizado", "Pendiente", "Guardando", "Error"}
            For E = 1 To 4
                Assert.Equal("Estatus modificado a " & Nombres(E - 1), BAS_TAREAS.CambiarStatusTarea(Cod, E))
                Assert.Equal(E, CInt(BAS_TAREAS.MostrarBASTAREAS().Rows(0)("Estatus")))
            Next
            ' A successful comment change returns Nothing rather than a message.
            Assert.Null(BAS_TAREAS.CambiarComentTarea(Cod, "Sin espacio"))
            Assert.Equal("Sin espacio", BAS_TAREAS.MostrarBASTAREAS().Rows(0)("Coment"))
            BAS_TAREAS.BorrarTarea(Cod)
            Assert.Equal({"Uno"}, Tareas().Rows.Cast(Of DataRow).Select(Function(R) R("DeesBD").ToString))
            SinMensajes(D)
        End Using
    End Sub

    <Fact>
    Public Sub Respaldo_por_el_procedimiento_y_su_zip()
        Using D As New Dialogos()
            Fuente()
            ' The reply starts with the database name, then the full path. The folder and file
            ' name are joined with "\", then further fields follow.
            Dim Respuesta = BAS_TAREAS.RespaldoDataBase("Fuente", Carpeta & "/r", "Fuente.bak")
            Assert.StartsWith("Fuente|" & Carpeta & "/r\Fuente.bak|", Respuesta)
            Dim Bak = File.ReadAllBytes(Carpeta & "/r\Fuente.bak")
            ' The backup is checked by its header and by the table and row text it contains, not
            ' by restoring it.
            Assert.Equal("SQLite format 3", Text.Encoding.ASCII.GetString(Bak, 0, 15))
            Assert.Contains("Clientes", Text.Encoding.ASCII.GetString(Bak))
            Assert.Contains("Luis", Text.Encoding.ASCII.GetString(Bak))
            ' A missing database produces an "Error|" reply instead of an exception.
            Assert.StartsWith("Error|Error ejecutando respaldo", BAS_TAREAS.RespaldoDataBase("NoExiste", Carpeta, "NoExiste.bak"))

            Assert.StartsWith("Comprimir exitoso!", BAS_TAREAS.ComprimirArchivo(Carpeta & "/r\Fuente.bak", Carpeta & "/r\Fuente.zip"))
            Using Zip = ZipFile.OpenRead(Carpeta & "/r\Fuente.zip")
                Assert.EndsWith("Fuente.bak", Assert.Single(Zip.Entries).Name)
                ' The single entry's uncompressed length must equal the .bak's byte count, so the
                ' whole file was archived.
                Assert.Equal(Bak.Length, Zip.Entries(0).Length)
            End Using
            SinMensajes(D)
        End Using
    End Sub
End Class
