Imports System.Data.SqlClient
Imports ServiceNORRENO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test starts in a fresh working folder holding the connection file, with database NORRENO
''' and its tables created by the service's own Crear* subs (BASEMAIL by the schema of NORRENO's
''' CrearTablaEmail), all empty, and the active connection loaded.
''' </summary>
Public MustInherit Class Base
    Implements IDisposable

    ''' <summary>
    ''' A per-instance folder named "svc_" plus the first 10 hex characters of a new GUID, so no two
    ''' test instances share a folder; Dispose deletes it.
    ''' </summary>
    Protected ReadOnly Carpeta As String = Path.Combine(Path.GetTempPath(), "svc_" & Guid.NewGuid().ToString("N").Substring(0, 10))
    ''' <summary>
    ''' Captured when the field initialises, before the constructor changes the working directory,
    ''' so Dispose can put it back.
    ''' </summary>
    Private ReadOnly Anterior As String = Environment.CurrentDirectory

    Sub New()
        Directory.CreateDirectory(Carpeta)
        Environment.CurrentDirectory = Carpeta
        ' Header, an inactive row with Status 0, and the active NORRENO row with Status 1.
        ' CadConexDLL_toma_la_fila_activa_del_archivo_cifrado checks that the Status 1 row is the
        ' one loaded. CadConex is left empty in both rows.
        Dim Filas = {"Descrip|DesIstan|DesBD|Usuario|Pass|CadConex|Pais|App|Status",
                     "Vieja|10.9.9.9|OTRA|nadie|nada||MX|NORRENO|0",
                     "Empresa|" & Instancia & "|NORRENO|" & UsuarioSQL & "|" & ClaveSQL & "||MX|NORRENO|1"}
        ' Each field is encrypted on its own and the fields are rejoined with "|", so the
        ' separators stay plain text while every value is ciphered.
        File.WriteAllText(Conex.Dir_ConexApp, String.Join(Environment.NewLine,
            Filas.Select(Function(F) String.Join("|", F.Split("|"c).Select(Function(C) Encriptacion.Encriptar(C))))))
        ' Runs against master and creates NORRENO only when it is missing. The database therefore
        ' outlives each test, which is why the tables are emptied below. Test parallelisation is
        ' disabled because every test shares this database, the working directory and the static
        ' state of Conex and the other modules.
        Sql("IF NOT EXISTS (SELECT * FROM sysdatabases WHERE (name = 'NORRENO')) BEGIN CREATE DATABASE NORRENO END")
        ' Loads the active connection from the file just written; the returned string is not
        ' needed here.
        Conex.CadConexDLL()
        ' Any message recorded by Dialogos while the tables are created makes SinMensajes throw,
        ' so the constructor itself fails the test.
        Using D As New Dialogos()
            CrearTablas()
            SinMensajes(D)
        End Using
        ' Creates BASEMAIL only if absent, then empties all five tables, so each test starts with
        ' no rows left over from an earlier test.
        Sql("USE NORRENO
IF OBJECT_ID (N'dbo.BASEMAIL', N'U') IS NULL
CREATE TABLE BASEMAIL(IDEmail INT PRIMARY KEY NOT NULL, IMailHost VARCHAR(100), IMailPort VARCHAR(10),
 IMailUser VARCHAR(100), IMailPwd VARCHAR(200), IMailSender VARCHAR(100), IMailBody VARCHAR(MAX),
 IMailDest1 VARCHAR(100), IMailDest2 VARCHAR(100), IMailDest3 VARCHAR(100), TipoEmail VARCHAR(1));
DELETE FROM BASCONF; DELETE FROM BASBD; DELETE FROM BASFTP; DELETE FROM BASTAREAS; DELETE FROM BASEMAIL;")
        Conex.ConxSQL2 = CadenaMaster()
        ' Resets the shared email data, which Ejecutar1 fills from BASEMAIL, so a previous test's
        ' values are not carried over.
        Email_Installer.DatEmail = New DatosEmail
        ' Cleared so that a log path read after a run can only have been set during the current
        ' test.
        Utilitarios.RutaLog = Nothing
    End Sub

    ''' <summary>
    ''' Called once by the constructor and again by Tablas_creadas_dos_veces_guardan_su_forma, so
    ''' running it a second time must be harmless.
    ''' </summary>
    Protected Shared Sub CrearTablas()
        BAS_CONFIG.CrearTablaConfig()
        BasesDatos.CrearTablaBasesDatosBack()
        BAS_TAREAS.CrearTablaTareasPendientes()
        BAS_FTP.CrearTablaFTP()
    End Sub

    Protected Shared Sub SinMensajes(D As Dialogos)
        If D.Mensajes.Any() Then Throw New Sdk.XunitException("Mensajes: " & D.Todo)
    End Sub

    ''' <summary>Runs T-SQL on the server (catalog master) and returns its first result.</summary>
    Protected Shared Function Sql(Texto As String) As DataTable
        ' Opens a new connection to master on each call, so batches that touch NORRENO or Fuente
        ' must begin with USE. Fill reads only the first result set.
        Using Cn As New SqlConnection(CadenaMaster()), Da As New SqlDataAdapter(Texto, Cn)
            Dim DT As New DataTable
            Da.Fill(DT)
            Return DT
        End Using
    End Function

    ''' <summary>Database Fuente with three clients, and the backup procedure created on the server as Form5 does.</summary>
    Protected Shared Sub Fuente()
        Sql("IF NOT EXISTS (SELECT * FROM sysdatabases WHERE (name = 'Fuente')) BEGIN CREATE DATABASE Fuente END")
        ' Clientes is seeded only when the table is created, so Fuente keeps exactly three clients
        ' however many tests call this.
        Sql("USE Fuente
IF OBJECT_ID (N'dbo.Clientes', N'U') IS NULL
BEGIN
CREATE TABLE Clientes(Id INT, Nombre VARCHAR(40));
INSERT INTO Clientes VALUES (1,'Ana'),(2,'Luis'),(3,'Eva');
END")
        ' The procedure is dropped before it is created, so each call leaves a fresh copy of it on
        ' the server.
        BAS_TAREAS.BorrarProcRespaldo()
        BAS_TAREAS.CrearProcRespaldo()
    End Sub

    ''' <summary>A BASCONF row as Form5 gives it to GuardarConfig, with its changes.</summary>
    Protected Function Configuracion(CodBas As String, Optional Cambios As Action(Of DataRow) = Nothing) As DataTable
        Dim DT As New DataTable
        ' Every column is untyped with a default of "0", so each flag not set below reads as off.
        For Each Col In "CodBas Descrip SoloComp Ruta1 Ruta2 Ruta3 Ruta4 EsFTP EsDiario EsLunes EsMartes EsMiercoles EsJueves EsViernes EsSabado EsDomingo HoraD EsTiempo CadaMin EliminaDias DBServer DBUser DBPasword".Split(" "c)
            DT.Columns.Add(Col).DefaultValue = "0"
        Next
        Dim R = DT.Rows.Add()
        R("CodBas") = CodBas : R("Descrip") = "Respaldo " & CodBas : R("HoraD") = "23:00:00"
        R("Ruta1") = Carpeta & "/r1" : R("Ruta2") = "" : R("Ruta3") = "" : R("Ruta4") = ""
        ' The password is stored encrypted, in the same form as the other DB fields the service
        ' reads.
        R("DBServer") = Instancia : R("DBUser") = UsuarioSQL : R("DBPasword") = Encriptacion.Encriptar(ClaveSQL)
        ' Applied last, so a caller can override any of the values set above.
        If Cambios IsNot Nothing Then Cambios(R)
        Return DT
    End Function

    ''' <summary>A pending BASTAREAS row as CrearTarea builds it.</summary>
    Protected Function Tarea(BD As String, Optional Cambios As Action(Of DataRow) = Nothing) As DataTable
        Dim DT As New DataTable
        For Each Col In "DeesBD SoloComp Ruta1 Ruta2 Ruta3 Ruta4 EsFTP ServerFTP UserFTP PassFTP CarpetaFTP EliminaDias CodBas DesBas CodEsta DBServer DBUser DBPasword".Split(" "c)
            ' These columns default to "" rather than "0", so fields such as Ruta2 and the FTP
            ' data are empty unless a caller sets them.
            DT.Columns.Add(Col).DefaultValue = ""
        Next
        Dim R = DT.Rows.Add()
        R("DeesBD") = BD : R("SoloComp") = "0" : R("Ruta1") = Carpeta & "/r1" : R("EsFTP") = "0" : R("EliminaDias") = "0"
        ' CodEsta is the running station, so the service's own runs pick this task up;
        ' ServicioTests gives a task "OTRA" to show it is skipped.
        R("CodBas") = "C1" : R("DesBas") = "Diario" : R("CodEsta") = Conex.Estacion
        R("DBServer") = Instancia : R("DBUser") = UsuarioSQL : R("DBPasword") = Encriptacion.Encriptar(ClaveSQL)
        If Cambios IsNot Nothing Then Cambios(R)
        Return DT
    End Function

    Protected Shared Function Tareas() As DataTable
        ' Ordered by CodTarea, so row indexes follow the order in which tasks were inserted.
        Return Sql("USE NORRENO SELECT * FROM BASTAREAS ORDER BY CodTarea")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The working directory is restored before the delete, so the folder being removed is no
        ' longer current. A failed delete is swallowed so that cleanup cannot fail a test.
        Environment.CurrentDirectory = Anterior
        Try
            Directory.Delete(Carpeta, True)
        Catch
        End Try
    End Sub
End Class
