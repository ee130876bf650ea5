Imports System.Reflection

' What the tests share: the module folders they lay out on the one drive "/", the ERP data of
' the SQL Server stand-in, and the real form run against the stand-ins that tests/run.sh starts.
Public MustInherit Class Entorno
    Implements IDisposable

    Public Shared ReadOnly Raiz_Ftp As String = Environment.GetEnvironmentVariable("OBLAVEL_FTP_ROOT") & "/httpdocs/Renlenia_Update/"
    Private Shared ReadOnly Carpetas As String() = {"/Softtran", "/Almacen", "/Softcon", "/Renlenia_Bak", "/Softseg"}
    Private Const Tablas As String = "CREATE TABLE FAuxiliar (Codigo INTEGER, ValorAlfa1 TEXT, Valor3 REAL);" &
        "CREATE TABLE FBascli (Codcli TEXT, Nomcli TEXT);" &
        "CREATE TABLE FAuxil (CodAuxil INTEGER, NroAuxil INTEGER, TextAuxil TEXT);" &
        "CREATE TABLE FSeccion (Contabsec INTEGER);"
    Protected Formulario As RenleniaUpdate01

    Protected Sub New()
        Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Formulario IsNot Nothing Then Formulario.Dispose()
        ' The form changes to a module folder: leave it before it goes.
        Directory.SetCurrentDirectory(AppDomain.CurrentDomain.BaseDirectory)
        For Each Carpeta In Carpetas
            If Directory.Exists(Carpeta) Then Directory.Delete(Carpeta, True)
        Next
    End Sub

    ' A module folder on the drive with the given files, each "name=content"; a SOFTBD.INI
    ' naming the SQL Server stand-in where Servidor is True.
    Protected Shared Sub Crear_Modulo(Carpeta As String, Servidor As Boolean, ParamArray Ficheros As String())
        Directory.CreateDirectory(Carpeta)
        If Servidor Then File.WriteAllText(Carpeta & "/SOFTBD.INI", "[FGestor]" & vbCrLf & "Servidor=127.0.0.1" & vbCrLf & "DSN=ERP")
        For Each Fichero In Ficheros
            File.WriteAllText(Carpeta & "/" & Split(Fichero, "=", 2)(0), Split(Fichero, "=", 2)(1))
        Next
    End Sub

    ' The ERP database that the stand-in builds at the next login: the tables and these rows.
    Protected Shared Sub Datos_ERP(ParamArray Filas As String())
        Dim Script = Tablas
        For Each Fila In Filas
            Script &= "INSERT INTO " & Fila & ";"
        Next
        File.WriteAllText(Environment.GetEnvironmentVariable("OBLAVEL_SQL_SCRIPT"), Script)
    End Sub

    ' Opens the real form: its Load makes the staging folders, reads the last update's date and
    ' scans the drive.
    Protected Sub Abrir_Formulario()
        If Formulario IsNot Nothing Then Formulario.Dispose()
        Formulario = New RenleniaUpdate01
        Formulario.Show()
    End Sub

    Protected Function Privado(Nombre As String) As Object
        Return GetType(RenleniaUpdate01).GetField(Nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formulario)
    End Function
End Class
