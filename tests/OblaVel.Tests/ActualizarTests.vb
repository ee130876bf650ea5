Imports System.Reflection

' The update of a module and its report, run behind the key check, against the
' sample update root that the FTP stand-in serves.
Public Class ActualizarTests
    Inherits Entorno

    ''' <summary>
    ''' The seeded files set the case. Soft95.ini carries Codigo=FAB7, which picks the reports to
    ''' install. There are two dated executables beside SOFTTRAN.EXE. The backup folder holds two
    ''' earlier backups, and the older one's last access is set seven months back. The asserts below
    ''' expect the older entry of each pair to go and the newer to stay.
    ''' </summary>
    <Fact>
    Public Sub Actualizar_installs_SoftTran_backs_up_runs_AIASYNC_and_sends_the_log()
        Crear_Modulo("/Softtran", True, "SOFTTRAN.EXE=old", "Soft95.ini=[Soft95]" & vbCrLf & "Codigo=FAB7",
                     "SOFTTRAN_240101.exe=old version", "SOFTTRAN_991231.exe=recent version")
        Crear_Modulo("/Renlenia_Bak", False, "SOFTTRAN_20240101000000000.exe=old backup", "SOFTTRAN_20991231000000000.exe=recent backup")
        File.SetLastAccessTime("/Renlenia_Bak/SOFTTRAN_20240101000000000.exe", Now.AddMonths(-7))
        ' The only client row is code 0000, and no FSeccion rows exist, so the report takes this
        ' client's name.
        Datos_ERP("FBascli VALUES ('0000', 'Transportes Sur, S.A.')")
        ' Api_Renlenia.log sits beside the test assembly. Deleting it, and the server's earlier
        ' reports, lets the checks see only this run and lets Single find one report.
        Dim Api = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Api_Renlenia.log")
        File.Delete(Api)
        For Each Informe In Directory.GetFiles(Raiz_Ftp & "SOFTTRAN/Log", "*.log")
            File.Delete(Informe)
        Next
        ' The stale report is written after the form opens, because Load makes the staging
        ' folders. The assert on the installed report then shows the server's copy replaced it.
        Abrir_Formulario()
        ' Left in the staging area by an earlier update.
        File.WriteAllText("/Softseg/Renlenia_Update/Softtran/Doc_Crystal/Factura_FAB7.rpt", "stale")

        ' The argument "1" selects SoftTran; the next test passes "2" for SoftGes.
        Metodo("Actualizar").Invoke(Formulario, {"1"})

        Assert.Equal(File.ReadAllText(Raiz_Ftp & "SOFTTRAN/SOFTTRAN.EXE"), File.ReadAllText("/Softtran/SOFTTRAN.EXE"))
        ' EndsWith is case-sensitive, so the seeded backups ending ".exe" are skipped. Only the
        ' new backup of SOFTTRAN.EXE matches, named with 17 digits like the seeded ones.
        Dim Copia = Directory.GetFiles("/Renlenia_Bak").Single(Function(Fichero) Fichero.EndsWith(".EXE"))
        Assert.Matches("^SOFTTRAN_\d{17}\.EXE$", Path.GetFileName(Copia))
        Assert.Equal("old", File.ReadAllText(Copia))
        For Each Instalado In {"Softtran_Datos.dll", "RenleniaTBai.dll", "RENLENIATBAI/RenleniaTBai_Firma.dll", "Doc_Crystal/Factura_FAB7.rpt"}
            Assert.True(File.Exists("/Softtran/" & Instalado), Instalado)
        Next
        ' The server folder is DOC_CRYSTAL and the local one is Doc_Crystal. On this
        ' case-sensitive drive the report still lands under the local spelling.
        Assert.Equal(File.ReadAllText(Raiz_Ftp & "SOFTTRAN/DOC_CRYSTAL/Factura_FAB7.rpt"), File.ReadAllText("/Softtran/Doc_Crystal/Factura_FAB7.rpt"))
        Assert.False(File.Exists("/Softtran/Doc_Crystal/Albaran_OTRO.rpt"))
        Assert.False(File.Exists("/Softtran/SOFTTRAN_240101.exe"))
        Assert.True(File.Exists("/Softtran/SOFTTRAN_991231.exe"))
        Assert.False(File.Exists("/Renlenia_Bak/SOFTTRAN_20240101000000000.exe"))
        Assert.True(File.Exists("/Renlenia_Bak/SOFTTRAN_20991231000000000.exe"))
        ' The tool logs in its current folder, so this file shows it ran from /Softtran with the
        ' argument AUTO.
        Assert.Equal("AIASYNC.EXE AUTO", File.ReadAllText("/Softtran/ErpTool.log").Trim())
        Dim Traza = File.ReadAllLines(Directory.GetFiles("/Softseg/Renlenia_Update/Softtran/Log").Single())
        ' The success line is the second to last line of the trace, not the last.
        Assert.EndsWith("Proceso de actualización finalizado satisfactoriamente.", Traza(Traza.Length - 2))
        Dim Enviado = Directory.GetFiles(Raiz_Ftp & "SOFTTRAN/Log", "*.log").Single()
        ' The sent name is 14 digits, then the client name with its comma and dots turned into
        ' underscores, then "_OK".
        Assert.Matches("^\d{14}_Transportes Sur_ S_A__OK\.log$", Path.GetFileName(Enviado))
        Assert.Equal(File.ReadAllText(Enviado), String.Join(vbCrLf, Traza) & vbCrLf)
        Dim Mensajes = File.ReadAllText(Api)
        Assert.Contains("Actualizando módulo SOFTTRAN", Mensajes)
        Assert.Contains("finalizado satisfactoriamente: SOFTTRAN", Mensajes)
    End Sub

    <Fact>
    Public Sub Actualizar_installs_SoftGes_in_Almacen_and_drops_its_reports_of_other_makers()
        Crear_Modulo("/Almacen", False, "SOFTGES.EXE=old", "Soft95.ini=[Soft95]" & vbCrLf & "Codigo=FAB7")
        ' The folder already exists as RenleniaTBai, and the signing DLL is expected under that
        ' spelling. SoftTran, with no such folder, got RENLENIATBAI.
        Directory.CreateDirectory("/Almacen/RenleniaTBai")
        Abrir_Formulario()

        Metodo("Actualizar").Invoke(Formulario, {"2"})

        Assert.Equal(File.ReadAllText(Raiz_Ftp & "SOFTGES/SOFTGES.EXE"), File.ReadAllText("/Almacen/SOFTGES.EXE"))
        For Each Instalado In {"Softges_Datos.dll", "x64/Softges_X64.dll", "x86/Softges_X86.dll", "RenleniaTBai/RenleniaTBai_Firma.dll", "Doc_Crystal/Factura_FAB7.rpt"}
            Assert.True(File.Exists("/Almacen/" & Instalado), Instalado)
        Next
        Assert.False(File.Exists("/Almacen/Doc_Crystal/Albaran_OTRO.rpt"))
        Assert.Equal("AIASYNC.EXE AUTO", File.ReadAllText("/Almacen/ErpTool.log").Trim())
    End Sub

    <Fact>
    Public Sub DownLoad_of_a_file_missing_on_the_server_fails_and_leaves_no_file()
        Abrir_Formulario()
        ' The report field is filled directly, since DownLoad is called here on its own rather
        ' than through Actualizar.
        GetType(RenleniaUpdate01).GetField("Nombre_Informe", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Formulario, "C:\Softseg\Renlenia_Update\SOFTTRAN\Log\Traza.log")
        Dim Destino = "C:\Softseg\Renlenia_Update\SOFTTRAN\NOEXISTE.EXE"

        Assert.False(Metodo("DownLoad").Invoke(Formulario, {"ftp://ftp.updates.example/httpdocs/Renlenia_Update/SOFTTRAN/NOEXISTE.EXE", Destino}))
        Assert.False(File.Exists(Destino))
    End Sub

    ''' <summary>
    ''' This looks up private instance methods only. A misspelt name returns Nothing, and Invoke
    ''' then throws.
    ''' </summary>
    Private Shared Function Metodo(Nombre As String) As MethodInfo
        Return GetType(RenleniaUpdate01).GetMethod(Nombre, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function
End Class
