''' <summary>
''' Builds SQL Server connection strings from INI settings and publishes them through module-level
''' properties. Each property setter except CONEXIONSQLSOFTTRAN stores the value and also copies it
''' into ModuleBD of Clases_AIA and Clases_AIATrans, so those libraries use the same connections.
''' The Iniciar_* routines read server, catalog, user and password with LeeINI, falling back to
''' defaults, and assign the result to one property. When Sw_Conta_Aia is set, the SOFTCON, SALVIV,
''' DAT and DATX routines copy CONEXIONSQL instead of reading an INI. Iniciar_BD or Iniciar_BD_GD
''' must therefore run before them, and whichever of those two runs last decides CONEXIONSQL.
''' </summary>
Public Module ModBD
    ''' <summary>
    ''' Assigning this property also pushes the string into both class libraries, so it has to be
    ''' set through the property, not through the backing field, for them to see the change.
    ''' </summary>
    Public Property CONEXIONSQL As String
        Get
            Return CONEXIONSQLValue
        End Get
        Set(value As String)
            CONEXIONSQLValue = value
            Clases_AIA.ModuleBD.CONEXIONSQL = value
            Clases_AIATrans.ModuleBD.CONEXIONSQL = value
        End Set
    End Property
    Private CONEXIONSQLValue As String

    Public Property CONEXIONSQLSALVIV As String
        Get
            Return CONEXIONSQLSALVIVValue
        End Get
        Set(value As String)
            CONEXIONSQLSALVIVValue = value
            Clases_AIA.ModuleBD.CONEXIONSQLSALVIV = value
            Clases_AIATrans.ModuleBD.CONEXIONSQLSALVIV = value
        End Set
    End Property
    Private CONEXIONSQLSALVIVValue As String

    Public Property CONEXIONSQLDATA As String
        Get
            Return CONEXIONSQLDATAValue
        End Get
        Set(value As String)
            CONEXIONSQLDATAValue = value
            Clases_AIA.ModuleBD.CONEXIONSQLDATA = value
            Clases_AIATrans.ModuleBD.CONEXIONSQLDATA = value
        End Set
    End Property
    Private CONEXIONSQLDATAValue As String

    Public Property CONEXIONSQLDATAX As String
        Get
            Return CONEXIONSQLDATAXValue
        End Get
        Set(value As String)
            CONEXIONSQLDATAXValue = value
            Clases_AIA.ModuleBD.CONEXIONSQLDATAX = value
            Clases_AIATrans.ModuleBD.CONEXIONSQLDATAX = value
        End Set
    End Property
    Private CONEXIONSQLDATAXValue As String

    Public Property CONEXIONSQLSOFTCON As String
        Get
            Return CONEXIONSQLSOFTCONValue
        End Get
        Set(value As String)
            CONEXIONSQLSOFTCONValue = value
            Clases_AIA.ModuleBD.CONEXIONSQLSOFTCON = value
            Clases_AIATrans.ModuleBD.CONEXIONSQLSOFTCON = value
        End Set
    End Property
    Private CONEXIONSQLSOFTCONValue As String
    Public Property CONEXIONSQLHORAS As String
        Get
            Return CONEXIONSQLHORASValue
        End Get
        Set(value As String)
            CONEXIONSQLHORASValue = value
            Clases_AIA.ModuleBD.CONEXIONSQLHORAS = value
            Clases_AIATrans.ModuleBD.CONEXIONSQLHORAS = value
        End Set
    End Property
    Private CONEXIONSQLHORASValue As String
    ''' <summary>
    ''' Unlike the other setters, this one keeps the value only in this module and pushes nothing
    ''' into Clases_AIA or Clases_AIATrans.
    ''' </summary>
    Public Property CONEXIONSQLSOFTTRAN As String
        Get
            Return CONEXIONSQLSOFTTRANValue
        End Get
        Set(value As String)
            CONEXIONSQLSOFTTRANValue = value
        End Set
    End Property
    Private CONEXIONSQLSOFTTRANValue As String
    Public Property CONEXIONTBAI As String
        Get
            Return CONEXIONTBAIValue
        End Get
        Set(value As String)
            CONEXIONTBAIValue = value
            Clases_AIA.ModuleBD.CONEXIONTBAI = value
            Clases_AIATrans.ModuleBD.CONEXIONTBAI = value
        End Set
    End Property
    Private CONEXIONTBAIValue As String
    Public Const UsrTBAI As String = "RenleniaTBAIUsr"
    Public Const PwdTBAI As String = "<password>"

    Public Sub Iniciar_BD()

        ' The check reads the key with an empty default and only shows a message. Execution then
        ' continues, so a missing key produces a string whose server is the literal default
        ' "Servidor".
        If LeeINI(".\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI")
        ' Each missing key takes its default. With only Servidor=SRV1 present, the result is "Data
        ' source=SRV1;initial catalog=ALMACEN;user id =SA; password = ; Connection Timeout=60; ".
        CONEXIONSQL = "Data source=" + LeeINI(".\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
        "initial catalog=" + LeeINI(".\SOFTBD.ini", "FGESTOR", "DSN", "ALMACEN") + ";" +
        "user id =" + LeeINI(".\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
        "password = " + LeeINI(".\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " +
        "Connection Timeout=60; "
    End Sub


    Public Sub Iniciar_BD_Softtran()
        ' The path points at a SOFTTRAN folder beside the current one. Its keys and defaults are
        ' the same as in Iniciar_BD, but the result goes to CONEXIONSQLSOFTTRAN.
        Dim Ruta = "..\SOFTTRAN\SOFTBD.INI"

        If LeeINI(Ruta, "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI")
        CONEXIONSQLSOFTTRAN = "Data source=" + LeeINI(Ruta, "FGestor", "Servidor", "Servidor") + ";" +
        "initial catalog=" + LeeINI(Ruta, "FGESTOR", "DSN", "ALMACEN") + ";" +
        "user id =" + LeeINI(Ruta, "FGESTOR", "UID", "SA") + "; " +
        "password = " + LeeINI(Ruta, "FGESTOR", "PWD", "") + "; " +
        "Connection Timeout=60; "
    End Sub

    Public Sub Iniciar_Bd_Softcon()
        ' In this mode the accounting data is reached through the main connection, so no SOFTCON
        ' INI is read, and the result depends on CONEXIONSQL already being set.
        If Sw_Conta_Aia Then
            CONEXIONSQLSOFTCON = CONEXIONSQL
            Exit Sub
        End If

        If LeeINI("..\SOFTCON\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI para SOFTCON")
        ' The catalog comes from the Database key, not DSN, with default SOFTCON. The timeout is
        ' 300 seconds instead of 60.
        CONEXIONSQLSOFTCON = "Data source=" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
        "initial catalog=" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGestor", "Database", "SOFTCON") + ";" +
        "user id =" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
        "password = " + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " + "Connection Timeout=300; "
        If Sw_Conta_Aia Then
            CONEXIONSQLSOFTCON = CONEXIONSQL
        End If
    End Sub

    Public Sub Iniciar_Bd_Salviv(Empresa As String)
        If Sw_Conta_Aia Then
            CONEXIONSQLSALVIV = CONEXIONSQL
            Exit Sub
        End If

        If LeeINI("..\SOFTCON\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI para SOFTCON")

        ' The catalog is SALVIV followed by the company code as given. Empresa "03" gives
        ' SALVIV03, and an empty code gives just SALVIV.
        CONEXIONSQLSALVIV = "Data source=" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
            "initial catalog=SALVIV" + Empresa + ";" + "user id =" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
            "password = " + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " + "Connection Timeout=300; "

        If Sw_Conta_Aia Then
            CONEXIONSQLSALVIV = CONEXIONSQL
        End If
    End Sub

    Public Sub Iniciar_Bd_DAT(Empresa As String, A As Double)
        If Sw_Conta_Aia Then
            CONEXIONSQLDATA = CONEXIONSQL
            Exit Sub
        End If

        If LeeINI("..\SOFTCON\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI para SOFTCON")

        ' Format pads the number to at least two digits. Empresa "01" with A=5 gives catalog
        ' DAT0105, and A=12 gives DAT0112.
        CONEXIONSQLDATA = "Data source=" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
            "initial catalog=DAT" + Empresa + Format(A, "00") + ";" + "user id =" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
            "password = " + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " + "Connection Timeout=300; "

        If Sw_Conta_Aia Then
            CONEXIONSQLDATA = CONEXIONSQL
        End If
    End Sub

    Public Sub Iniciar_BDH()

        If LeeINI(".\SOFTBDHORAS.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBDHORAS.INI")
        ' The settings come from SOFTBDHORAS.INI in the current folder, and the timeout is 3000
        ' seconds.
        CONEXIONSQLHORAS = "Data source=" + LeeINI(".\SOFTBDHORAS.ini", "FGestor", "Servidor", "Servidor") + ";" +
        "initial catalog=" + LeeINI(".\SOFTBDHORAS.ini", "FGESTOR", "DSN", "ALMACEN") + ";" +
        "user id =" + LeeINI(".\SOFTBDHORAS.ini", "FGESTOR", "UID", "SA") + "; " +
        "password = " + LeeINI(".\SOFTBDHORAS.ini", "FGESTOR", "PWD", "") + "; " +
        "Connection Timeout=3000; "
    End Sub


    Public Sub Iniciar_Bdx_DAT(Empresa As String, A As Double)

        If Sw_Conta_Aia Then
            CONEXIONSQLDATAX = CONEXIONSQL
            Exit Sub
        End If

        If LeeINI("..\SOFTCON\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI para SOFTCON")

        ' CStr does not pad, so here Empresa "01" with A=5 gives DAT015, while Iniciar_Bd_DAT
        ' would give DAT0105 for the same input.
        CONEXIONSQLDATAX = "Data source=" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
            "initial catalog=DAT" + Empresa + CStr(A) + ";" + "user id =" + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
            "password = " + LeeINI("..\SOFTCON\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " + "Connection Timeout=300; "

        If Sw_Conta_Aia Then
            CONEXIONSQLDATAX = CONEXIONSQL
        End If
    End Sub


    Public Sub Iniciar_Bd_TBai()
        ' Only the server is read from SOFTBD.ini, and it is not checked for being empty. The
        ' catalog name and credentials are the module constants above, so this connection ignores
        ' the INI's UID and PWD.
        CONEXIONTBAI = "Data source=" + LeeINI(".\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
            "initial catalog=" + "RenleniaTBAI" + ";" + "user id =" + UsrTBAI + "; " +
            "password = " + PwdTBAI + ";" + "Connection Timeout=60; "
    End Sub


    Public Sub Iniciar_BD_GD()

        If LeeINI(".\SOFTBD.INI", "FGestor", "SERVIDOR", "") = "" Then MsgBox("Debe indicar el nombre del servidor en el SOFTBD.INI")

        ' This replaces CONEXIONSQL, including in both libraries, with a catalog named AIAGD plus
        ' GLOBAL_IDINSTALACION. Routines that reuse CONEXIONSQL under Sw_Conta_Aia will then point
        ' at that database.
        CONEXIONSQL = "Data source=" + LeeINI(".\SOFTBD.ini", "FGestor", "Servidor", "Servidor") + ";" +
        "initial catalog=" + "AIAGD" + GLOBAL_IDINSTALACION + ";" +
        "user id =" + LeeINI(".\SOFTBD.ini", "FGESTOR", "UID", "SA") + "; " +
        "password = " + LeeINI(".\SOFTBD.ini", "FGESTOR", "PWD", "") + "; " +
        "Connection Timeout=60; "
    End Sub

End Module
