' ModBD's connection strings: each built from its INI file, read as Windows reads it,
' and handed to Clases_AIA and Clases_AIATrans.
Public Class ModBDTests
    ''' <summary>
    ''' Each test rebuilds this folder tree from scratch in the constructor below.
    ''' </summary>
    Private Shared ReadOnly Raiz As String = Path.Combine(Path.GetTempPath(), "oblavel_ini")

    Public Sub New()
        If Directory.Exists(Raiz) Then Directory.Delete(Raiz, True)
        ' These files test how the INI is read. The section and keys are in any case, blanks sit
        ' around names and values, and a password in quotes keeps its inner space.
        Escribir("Almacen/softbd.ini", "[fgestor]", " servidor = SRV1 ", "dsn=GESTION", "uid=usr", "pwd=""pw 1""")
        Escribir("Almacen/SoftBDHoras.Ini", "[FGestor]", "Servidor=SRVH")
        Escribir("softcon/SoftBD.INI", "[FGestor]", "Servidor=SRVC", "Database=CONTA", "UID=uc", "PWD=pc")
        ' Servidor=NO sits in another section before [FGESTOR]. Only the matching section's keys
        ' count.
        Escribir("SoftTran/SOFTBD.INI", "[Otra]", "Servidor=NO", "[FGESTOR]", "Servidor=SRVT", "DSN=TRANS")
        ' The strings come from INI files read relative to this current folder. Almacen is the
        ' base, and softcon and SoftTran are its siblings.
        Directory.SetCurrentDirectory(Path.Combine(Raiz, "Almacen"))
        ' This suffix gives the catalog AIAGD07.
        GLOBAL_IDINSTALACION = "07"
    End Sub

    Private Shared Sub Escribir(Fichero As String, ParamArray Lineas As String())
        Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(Raiz, Fichero)))
        File.WriteAllLines(Path.Combine(Raiz, Fichero), Lineas)
    End Sub

    ''' <summary>
    ''' A string counts as handed on only if ModBD's variable and both libraries' CONEXIONSQL copies
    ''' hold the same text.
    ''' </summary>
    Private Shared Sub Entregada(Esperada As String, Propia As String, Aia As String, AiaTrans As String)
        Assert.Equal(Esperada, Propia)
        Assert.Equal(Esperada, Aia)
        Assert.Equal(Esperada, AiaTrans)
    End Sub

    <Fact>
    Public Sub Iniciar_calls_build_each_string_from_its_INI_and_hand_it_on()
        Sw_Conta_Aia = False
        Iniciar_BD_GD()
        Entregada("Data source=SRV1;initial catalog=AIAGD07;user id =usr; password = pw 1; Connection Timeout=60; ",
                  CONEXIONSQL, Clases_AIA.ModuleBD.CONEXIONSQL, Clases_AIATrans.ModuleBD.CONEXIONSQL)
        Iniciar_BD()
        Entregada("Data source=SRV1;initial catalog=GESTION;user id =usr; password = pw 1; Connection Timeout=60; ",
                  CONEXIONSQL, Clases_AIA.ModuleBD.CONEXIONSQL, Clases_AIATrans.ModuleBD.CONEXIONSQL)
        Iniciar_BD_Softtran()
        ' This INI has no UID or PWD, so the user defaults to SA and the password is empty. Only
        ' ModBD's own variable is checked.
        Assert.Equal("Data source=SRVT;initial catalog=TRANS;user id =SA; password = ; Connection Timeout=60; ", CONEXIONSQLSOFTTRAN)
        Iniciar_Bd_Softcon()
        Entregada("Data source=SRVC;initial catalog=CONTA;user id =uc; password = pc; Connection Timeout=300; ",
                  CONEXIONSQLSOFTCON, Clases_AIA.ModuleBD.CONEXIONSQLSOFTCON, Clases_AIATrans.ModuleBD.CONEXIONSQLSOFTCON)
        Iniciar_Bd_Salviv("01")
        Entregada("Data source=SRVC;initial catalog=SALVIV01;user id =uc; password = pc; Connection Timeout=300; ",
                  CONEXIONSQLSALVIV, Clases_AIA.ModuleBD.CONEXIONSQLSALVIV, Clases_AIATrans.ModuleBD.CONEXIONSQLSALVIV)
        ' The second argument is padded to two digits here, 5 becoming "05", giving DAT0105.
        ' Iniciar_Bdx_DAT below gives DAT015.
        Iniciar_Bd_DAT("01", 5)
        Entregada("Data source=SRVC;initial catalog=DAT0105;user id =uc; password = pc; Connection Timeout=300; ",
                  CONEXIONSQLDATA, Clases_AIA.ModuleBD.CONEXIONSQLDATA, Clases_AIATrans.ModuleBD.CONEXIONSQLDATA)
        Iniciar_Bdx_DAT("01", 5)
        Entregada("Data source=SRVC;initial catalog=DAT015;user id =uc; password = pc; Connection Timeout=300; ",
                  CONEXIONSQLDATAX, Clases_AIA.ModuleBD.CONEXIONSQLDATAX, Clases_AIATrans.ModuleBD.CONEXIONSQLDATAX)
        ' SoftBDHoras.Ini names the server. The catalog ALMACEN, the user SA and the 3000-second
        ' timeout come from the code, not the file.
        Iniciar_BDH()
        Entregada("Data source=SRVH;initial catalog=ALMACEN;user id =SA; password = ; Connection Timeout=3000; ",
                  CONEXIONSQLHORAS, Clases_AIA.ModuleBD.CONEXIONSQLHORAS, Clases_AIATrans.ModuleBD.CONEXIONSQLHORAS)
        ' The server comes from Almacen's softbd.ini; the user and PwdTBAI are fixed. Here no
        ' blank comes before Connection Timeout.
        Iniciar_Bd_TBai()
        Entregada("Data source=SRV1;initial catalog=RenleniaTBAI;user id =RenleniaTBAIUsr; password = " & PwdTBAI & ";Connection Timeout=60; ",
                  CONEXIONTBAI, Clases_AIA.ModuleBD.CONEXIONTBAI, Clases_AIATrans.ModuleBD.CONEXIONTBAI)
        Directory.SetCurrentDirectory(Raiz)
        ' The parent folder has no INI, so the server falls back to the literal "Servidor".
        Iniciar_Bd_TBai()
        Assert.StartsWith("Data source=Servidor;", CONEXIONTBAI)
    End Sub

    <Fact>
    Public Sub With_the_accounting_in_the_ERP_database_Softcon_strings_copy_CONEXIONSQL()
        ' Iniciar_BD runs first so CONEXIONSQL holds the GESTION string to copy. The flag is
        ' shared, so it is reset before the asserts for other tests.
        Sw_Conta_Aia = True
        Iniciar_BD()
        Iniciar_Bd_Softcon()
        Iniciar_Bd_Salviv("01")
        Iniciar_Bd_DAT("01", 5)
        Iniciar_Bdx_DAT("01", 5)
        Sw_Conta_Aia = False

        For Each Copia In {CONEXIONSQLSOFTCON, CONEXIONSQLSALVIV, CONEXIONSQLDATA, CONEXIONSQLDATAX, Clases_AIA.ModuleBD.CONEXIONSQLSOFTCON, Clases_AIATrans.ModuleBD.CONEXIONSQLDATAX}
            Assert.Equal("Data source=SRV1;initial catalog=GESTION;user id =usr; password = pw 1; Connection Timeout=60; ", Copia)
        Next
    End Sub
End Class
