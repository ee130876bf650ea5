Imports System.Net
Imports System.IO
Imports System.Security.AccessControl
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Clases_AIA
Imports System.Data.SqlClient

Public Class RenleniaUpdate01
    Public ftpUser As String
    Public ftpPwd As String
    Dim fwr As Net.FtpWebRequest
    ''' <summary>
    ''' Hosts and credentials used by every FTP request in this class; Nombre_Ftp is the base URL
    ''' that Enviar_Informe appends the log path to.
    ''' </summary>
    Private Const Adresa As String = "ftp.updates.example"
    Private Const ID As String = "<ftp-user>"
    Private Const pass As String = "<ftp-password>"
    Private Const Nombre_Ftp As String = "ftp://ftp.updates.example/httpdocs/"
    ''' <summary>
    ''' Shared run state: Modulo and DIRECTORIO_MODULO are set by Actualizar and read by
    ''' Buscar_Directorio and Enviar_Informe, and Nombre_Informe must be set before Grabar_Traza is
    ''' called.
    ''' </summary>
    Dim Unidades As String
    Dim Unidad_Programa As String
    Dim Nombre_Informe As String
    Dim Resultado_Proceso As String
    Dim DIRECTORIO_MODULO As String
    Dim Modulo As String
    ''' <summary>
    ''' Tabla_Archivos is used from index 1 to LIMITE_ARCHIVOS (index 0 is never read). The first
    ''' empty slot marks the end of the list. Entries are either a path relative to the module's
    ''' server folder, such as "X64/name", or "FOLDER~path", where FOLDER is another folder under
    ''' the server's update root.
    ''' </summary>
    Const LIMITE_ARCHIVOS As Integer = 1000
    Dim Tabla_Archivos(LIMITE_ARCHIVOS) As String
    ''' <summary>
    ''' Byte totals for the progress bar: Tamano_Total is the sum of listed sizes, and
    ''' Tamano_Parcial is the sum of the sizes of files downloaded so far.
    ''' </summary>
    Dim Tamano_Total As Double
    Dim Tamano_Parcial As Double
    Dim K As Integer
    Dim Numero_Archivos As Integer
    Dim Retorno As Long
    Dim Nombre_Cliente As String

    ''' <summary>
    ''' Prepares the form. It builds and empties the staging folders, reads the server stamp, then
    ''' probes each drive for module folders to decide which check boxes and which drive choices to
    ''' offer.
    ''' </summary>
    Private Sub RenleniaUpdate01_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Leyenda.Text = ""
        ListBox1.Items.Clear()
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("")
        ' From here on, MkDir on a folder that already exists, Kill on an empty folder, and errors
        ' raised inside called procedures are all ignored and execution continues at the next
        ' statement.
        On Error Resume Next
        Deshabilitar_Botones()
        Barra.Visible = False
        lblMegas.Text = ""
        TextBox1.Text = ""
        Nombre_Cliente = ""
        MkDir("C:\Softseg")
        MkDir("C:\Softseg\Renlenia_Update")
        MkDir("C:\Softseg\Renlenia_Update\Softtran")
        MkDir("C:\Softseg\Renlenia_Update\Softges")
        MkDir("C:\Softseg\Renlenia_Update\Softges\x64")
        MkDir("C:\Softseg\Renlenia_Update\Softges\x86")
        MkDir("C:\Softseg\Renlenia_Update\Softges\Doc_Crystal")
        MkDir("C:\Softseg\Renlenia_Update\Softtran\Doc_Crystal")
        MkDir("C:\Softseg\Renlenia_Update\Softcon")
        MkDir("C:\Softseg\Renlenia_Update\Conexion_Renlenia")
        MkDir("C:\Softseg\Renlenia_Update\Softges\Log")
        MkDir("C:\Softseg\Renlenia_Update\Softtran\Log")
        MkDir("C:\Softseg\Renlenia_Update\Softcon\Log")
        MkDir("C:\Softseg\Renlenia_Update\Conexion_Renlenia\Log")
        MkDir("C:\Softseg\Renlenia_Update\Softtran\RenleniaTBai")
        MkDir("C:\Softseg\Renlenia_Update\Softges\RenleniaTBai")
        ' Kill removes only the files directly inside each staging folder; the subfolders and
        ' their contents are kept here and are cleared per module later in Actualizar.
        Kill("C:\Softseg\Renlenia_Update\Softtran\*.*")
        Kill("C:\Softseg\Renlenia_Update\Softges\*.*")
        Kill("C:\Softseg\Renlenia_Update\Softcon\*.*")
        Kill("C:\Softseg\Renlenia_Update\Conexion_Renlenia\*.*")

        'Se busca fecha de la última actualización.
        Revisar_Fechas_Actualizacion()
        DoEvents()
        CheckBox1.Enabled = False
        CheckBox2.Enabled = False
        CheckBox3.Enabled = False
        Nombre_Cliente = ""
        Me.Show()
        Dim OS As String
        Dim NodoUnidades As String
        Dim Unid As String
        ' A drive counts as holding a module when Dir finds at least one normal file in its module
        ' folder. The client name is looked up from the first module folder found, because
        ' Buscar_Nombre_Cliente does nothing once Nombre_Cliente is set.
        For Each Unid In System.IO.Directory.GetLogicalDrives()
            Leyenda.Text = "Explorando unidad " & Unid
            NodoUnidades = ""
            ListBox1.Items.Add(Unid)
            DoEvents()
            OS = ""
            OS = Dir(Unid & "Softtran\*.*", vbNormal)
            If OS <> "" Then
                NodoUnidades = "S"
                CheckBox1.Enabled = True
                Leyenda.Text = "Explorando unidad " & Unid & "Softtran"
                DoEvents()
                Buscar_Nombre_Cliente(Unid & "Softtran\")
            End If
            OS = ""
            OS = Dir(Unid & "Almacen\*.*", vbNormal)
            If OS <> "" Then
                NodoUnidades = "S"
                CheckBox2.Enabled = True
                Leyenda.Text = "Explorando unidad " & Unid & "Almacen"
                DoEvents()
                Buscar_Nombre_Cliente(Unid & "Almacen\")
            End If
            OS = ""
            OS = Dir(Unid & "Softcon\*.*", vbNormal)
            If OS <> "" Then
                NodoUnidades = "S"
                CheckBox3.Enabled = True
                Leyenda.Text = "Explorando unidad " & Unid & "SoftCon"
                DoEvents()
            End If
            ' Only drives holding at least one module are offered. The leading empty item,
            ' selected below, means "all drives" in Actualizar.
            If NodoUnidades <> "" Then
                ComboBox1.Items.Add(Unid)
            End If
        Next
        ComboBox1.SelectedIndex = 0

        Habilitar_Botones()
        Leyenda.Text = ""
    End Sub

    ''' <summary>
    ''' Lists the *.SFD files in the server's update folder and turns the name found from column 58
    ''' of the listing into a display stamp. Any failure shows a message and ends the application.
    ''' </summary>
    Private Sub Revisar_Fechas_Actualizacion()
        Dim Fecha_Local As String
        Dim FecPeq As String
        Fecha_Local = ""
        Fecha.Text = ""
        Try
            Dim requestDir As FtpWebRequest
            requestDir = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/*.SFD"), FtpWebRequest)
            requestDir.Proxy = Nothing
            requestDir.Credentials = New NetworkCredential(ID, pass)
            requestDir.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim Sr As New StreamReader(requestDir.GetResponse.GetResponseStream)
            'Debemos leer el contenido del directorio para convertirlo en cadena 
            Dim Listar As String = Sr.ReadToEnd()
            Sr.Close()
            requestDir = Nothing
            ' Only the first ten characters of the name are used, as five two-character pieces:
            ' for example "0102030405..." is shown as "01/02/03 04:05". A blank listing leaves the
            ' label empty.
            If Trim(Validar(Listar)) <> "" Then
                FecPeq = Mid(Listar, 58, 100)
                Fecha_Local = Mid(FecPeq, 1, 2) & "/" & Mid(FecPeq, 3, 2) & "/" & Mid(FecPeq, 5, 2) & " " & Mid(FecPeq, 7, 2) & ":" & Mid(FecPeq, 9, 2)
                Fecha.Text = "Ultima actualización: " & Fecha_Local
            End If
        Catch ex As Exception
            MsgBox(ex.Message & ". No es posible acceder al servidor remoto. Inténtelo en otro momento.")
            End
        End Try
    End Sub

    ''' <summary>
    ''' Reads a client name into Nombre_Cliente from the database of the module folder given, but
    ''' only while no name has been found yet. It first makes that folder the current directory, so
    ''' the relative INI path and later relative paths elsewhere in the class resolve against it.
    ''' </summary>
    Private Sub Buscar_Nombre_Cliente(ByVal Unidad_Programa As String)
        If Nombre_Cliente = "" Then
            ChDrive(Mid(Unidad_Programa, 1, 3))
            ChDir(Unidad_Programa)
            ' The database is queried only when the INI in the program folder has a non-empty
            ' SERVIDOR key in section FGestor; otherwise Nombre_Cliente stays empty and a later
            ' folder may supply it.
            If LeeINI(".\SOFTBD.INI", "FGestor", "SERVIDOR", "") <> "" Then
                Iniciar_BD()
                Dim Conexion_SQL As New SqlConnection(CONEXIONSQL)
                Dim DataSet_SQL As New DataSet
                Dim Sentencia_SQL As String
                Dim DataTable_SQL As DataRow
                Nombre_Cliente = ""
                Conexion_SQL.Open()
                ' For the warehouse folder the name is ValorAlfa1 of auxiliary record 29999. If
                ' that value is blank, the name becomes "Factura " followed by Valor3 of record
                ' 20. The fallback is tried only when record 29999 exists.
                If UCase(Unidad_Programa) Like "*ALMACEN*" Then
                    Sentencia_SQL = "Select  * from FAuxiliar Where Codigo = 29999 "
                    Dim Comando_SQL As New SqlDataAdapter(Sentencia_SQL, Conexion_SQL)
                    DataSet_SQL.Clear()
                    Comando_SQL.SelectCommand.CommandText = Sentencia_SQL
                    Comando_SQL.SelectCommand.CommandTimeout = 60
                    Comando_SQL.Fill(DataSet_SQL)
                    If DataSet_SQL.Tables(0).Rows.Count <> 0 Then
                        DataTable_SQL = DataSet_SQL.Tables(0).Rows(0)
                        Nombre_Cliente = Trim(Validar(DataTable_SQL("ValorAlfa1")))
                        If Trim(Nombre_Cliente) = "" Then
                            Sentencia_SQL = "Select  * from FAuxiliar Where Codigo = 20 "
                            Dim Comando_SQL2 As New SqlDataAdapter(Sentencia_SQL, Conexion_SQL)
                            DataSet_SQL.Clear()
                            Comando_SQL2.SelectCommand.CommandText = Sentencia_SQL
                            Comando_SQL2.SelectCommand.CommandTimeout = 60
                            Comando_SQL2.Fill(DataSet_SQL)
                            If DataSet_SQL.Tables(0).Rows.Count <> 0 Then
                                DataTable_SQL = DataSet_SQL.Tables(0).Rows(0)
                                Nombre_Cliente = "Factura " & Valor(Validar(DataTable_SQL("Valor3")))
                            End If
                        End If
                    End If
                End If
                ' For the transport folder, the client code is read from characters 44 to 58 of
                ' auxiliary record type 1 linked to a section; the name of the client with the
                ' lowest section number is taken. If no row matches, a client whose code is all
                ' zeros (four, five or six digits) is tried instead.
                If UCase(Unidad_Programa) Like "*SOFTTRAN*" Then
                    Sentencia_SQL = "Select FBascli.Nomcli "
                    Sentencia_SQL = Sentencia_SQL & " From FBascli, FAuxil, FSeccion "
                    Sentencia_SQL = Sentencia_SQL & " Where FBascli.Codcli = RTrim(SubString(FAuxil.TextAuxil, 44, 15)) "
                    Sentencia_SQL = Sentencia_SQL & " and FAuxil.CodAuxil = 1 and FAuxil.NroAuxil = FSeccion.Contabsec "
                    Sentencia_SQL = Sentencia_SQL & " order by FSeccion.Contabsec asc    "
                    Dim Comando_SQL3 As New SqlDataAdapter(Sentencia_SQL, Conexion_SQL)
                    DataSet_SQL.Clear()
                    Comando_SQL3.SelectCommand.CommandText = Sentencia_SQL
                    Comando_SQL3.Fill(DataSet_SQL)
                    If DataSet_SQL.Tables(0).Rows.Count <> 0 Then
                        Nombre_Cliente = Trim(Validar(DataSet_SQL.Tables(0).Rows(0)("Nomcli")))
                    Else
                        Sentencia_SQL = "Select Nomcli from FBascli Where Codcli = '0000' or Codcli = '00000' or Codcli = '000000'"
                        Dim Comando_SQL4 As New SqlDataAdapter(Sentencia_SQL, Conexion_SQL)
                        DataSet_SQL.Clear()
                        Comando_SQL4.SelectCommand.CommandText = Sentencia_SQL
                        Comando_SQL4.Fill(DataSet_SQL)
                        If DataSet_SQL.Tables(0).Rows.Count <> 0 Then
                            Nombre_Cliente = Trim(Validar(DataSet_SQL.Tables(0).Rows(0)("Nomcli")))
                        End If
                    End If
                End If
                Conexion_SQL.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Locks the update controls while a scan or download runs; Habilitar_Botones re-enables only
    ''' the button and key box, leaving the check boxes as the drive scan set them.
    ''' </summary>
    Private Sub Deshabilitar_Botones()
        Button1.Enabled = False
        TextBox1.Enabled = False
        CheckBox1.Enabled = False
        CheckBox2.Enabled = False
        CheckBox3.Enabled = False
    End Sub

    Private Sub Habilitar_Botones()
        Button1.Enabled = True
        TextBox1.Enabled = True
    End Sub

    ''' <summary>
    ''' Runs the update for each checked module in a fixed order (1, 2, 3) and then ends the
    ''' application. A module whose steps raised handled errors still lets the next one run.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If TextBox1.Text <> "<download-key>" Then
            MsgBox("Clave de descarga incorrecta.", vbInformation, "Información")
            TextBox1.Focus()
            TextBox1.SelectionStart = 0
            TextBox1.SelectionLength = Len(TextBox1.Text)
            Exit Sub
        End If

        If CheckBox1.Checked = False And CheckBox2.Checked = False And CheckBox3.Checked = False Then
            MsgBox("Debe seleccionar el módulo que desea actualizar.", vbInformation, "Información")
            Exit Sub
        End If

        ' The DLL is looked up in the current directory, which Buscar_Nombre_Cliente may already
        ' have changed to a module folder during the load scan.
        If Not IO.File.Exists(".\Clases_Aia.dll") Then
            MsgBox("Con la nueva versión, debe ejecutar este programa desde el directorio del programa.", vbInformation, "Información")
            End
        End If
        If CheckBox1.Checked = True Then
            Actualizar("1")
        End If
        If CheckBox2.Checked = True Then
            Actualizar("2")
        End If
        If CheckBox3.Checked = True Then
            Actualizar("3")
        End If

        MsgBox("Net - Proceso de actualización finalizado satisfactoriamente.", vbInformation, "Información")
        End

    End Sub
    ''' <summary>
    ''' Updates one module, "1", "2" or "3", in stages whose code is kept in Etapa so the error
    ''' handler can report where it stopped. First it lists the server folders into Tabla_Archivos,
    ''' then downloads every entry to staging. For each selected drive holding the module it backs
    ''' up and overwrites installed files, runs the post-install program, and deletes old backups
    ''' and old versioned executables.
    ''' </summary>
    Private Sub Actualizar(ByVal Tipo_Modulo As String)
        Dim Fichero As String
        Dim Existe As Boolean
        Dim Etapa As String
        Dim Intentos As Integer
        Dim FecBAK As String
        Dim Dato1 As String
        Dim Dato2 As String
        Dim Tabla() As String
        Dim K As Integer
        Dim Log_Error As New FError_Clase

        Existe = False
        If Tipo_Modulo = "1" Then Modulo = "SOFTTRAN" : DIRECTORIO_MODULO = "Softtran"
        If Tipo_Modulo = "2" Then Modulo = "SOFTGES" : DIRECTORIO_MODULO = "Almacen"
        If Tipo_Modulo = "3" Then Modulo = "SOFTCON" : DIRECTORIO_MODULO = "Softcon"
        Log_Error.Enviar_Datos_Api_Renlenia_Detalle("ACTUALIZACION", "Actualizando módulo " & Modulo, "OblaVel")
        lblMegas.Text = ""
        ' Clearing the staging folders must not fail on missing or empty folders, so errors are
        ' ignored only for these Kill calls before the handler below takes over.
        On Error Resume Next
        ' The result stays "NOOK" unless the run reaches the end without the error handler having
        ' set Existe.
        Resultado_Proceso = "NOOK"
        Kill("C:\Softseg\Renlenia_Update\" & Modulo & "\*.*")
        Kill("C:\Softseg\Renlenia_Update\" & Modulo & "\Doc_Crystal\*.*")
        Kill("C:\Softseg\Renlenia_Update\" & Modulo & "\x64\*.*")
        Kill("C:\Softseg\Renlenia_Update\" & Modulo & "\x86\*.*")
        Kill("C:\Softseg\Renlenia_Update\" & Modulo & "\RenleniaTBai\*.*")
        On Error GoTo ERR_ACTUALIZAR
        Unidad_Programa = ""
        ' Each run gets its own log file named by the current time, using the pattern
        ' yyyyMMddHHmmss plus ".log", in the module's staging Log folder.
        Nombre_Informe = "C:\Softseg\Renlenia_Update\" & Modulo & "\Log\" & Format(Now, "yyyyMMddHHmmss") & ".log"
        Reloj(Me)
        Etapa = "01"
        Leyenda.Text = Modulo & " - Comienza el proceso de actualización..."
        Grabar_Traza(New String("-", 200))
        Grabar_Traza(Leyenda.Text)
        Etapa = "02"
        Leyenda.Text = Modulo & " - Conectando con el servidor..."
        DoEvents()


        ' The table is shared across calls, so it is emptied before a second module is listed;
        ' otherwise entries from the previous module would be downloaded again.
        For K = 1 To LIMITE_ARCHIVOS
            Tabla_Archivos(K) = ""
        Next K
        Tamano_Total = 0
        Numero_Archivos = 0

        Dim requestDir As FtpWebRequest
        requestDir = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/" & Modulo & "/*.*"), FtpWebRequest)
        requestDir.Proxy = Nothing
        requestDir.Credentials = New NetworkCredential(ID, pass)
        requestDir.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        Dim Sr As New StreamReader(requestDir.GetResponse.GetResponseStream)
        Dim Listar As String = Sr.ReadToEnd()
        Sr.Close()
        requestDir = Nothing
        ' Each listing line is read by fixed columns: characters 33 to 43 are the size and
        ' characters 58 onward are the name. Every line adds its size to the total, but only lines
        ' with a name are counted in Numero_Archivos. A blank line, such as the one after the
        ' final CrLf, fills a slot with "", which leaves the list unchanged.
        If Trim(Validar(Listar)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
            Tabla = Split(Listar, vbCrLf)
            For I = 0 To UBound(Tabla)
                Dato1 = Valor(Mid(Tabla(I), 33, 11))
                Dato2 = Trim(Mid(Tabla(I), 58, 100))
                Tamano_Total = Tamano_Total + Valor(Dato1)
                If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                For K = 1 To LIMITE_ARCHIVOS
                    If Tabla_Archivos(K) = "" Then
                        Tabla_Archivos(K) = Dato2
                        Exit For
                    End If
                Next K
            Next I
        End If

        Dim requestDir2 As FtpWebRequest
        ' Report files live in the module's DOC_CRYSTAL server subfolder. They are stored as
        ' "MODULE~DOC_CRYSTAL/name", so the download step fetches them from that subfolder and
        ' keeps the subfolder in the local path.
        If Modulo = "SOFTTRAN" Or Modulo = "SOFTGES" Then
            requestDir2 = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/" & Modulo & "/DOC_CRYSTAL/*.*"), FtpWebRequest)
            requestDir2.Proxy = Nothing
            requestDir2.Credentials = New NetworkCredential(ID, pass)
            requestDir2.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim Sr2 As New StreamReader(requestDir2.GetResponse.GetResponseStream)
            Dim Listar2 As String = Sr2.ReadToEnd()
            Sr2.Close()
            requestDir2 = Nothing
            If Trim(Validar(Listar2)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
                Tabla = Split(Listar2, vbCrLf)
                For I = 0 To UBound(Tabla)
                    Dato1 = Valor(Mid(Tabla(I), 33, 11))
                    Dato2 = Trim(Mid(Tabla(I), 58, 100))
                    Tamano_Total = Tamano_Total + Valor(Dato1)
                    If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                    For K = 1 To LIMITE_ARCHIVOS
                        If Tabla_Archivos(K) = "" Then
                            If Trim(Dato2) <> "" Then
                                Dato2 = "DOC_CRYSTAL/" & Dato2
                                Tabla_Archivos(K) = Modulo & "~" & Dato2
                                Exit For
                            End If
                        End If
                    Next K
                Next I
            End If
        End If

        ' The x64 and x86 subfolders exist only for module 2. Their entries are stored as plain
        ' relative paths such as "X64/name", which the download step appends to the module's
        ' server folder.
        If Modulo = "SOFTGES" Then
            Dim requestDir_X64 As FtpWebRequest
            requestDir_X64 = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/SOFTGES/X64/*.*"), FtpWebRequest)
            requestDir_X64.Proxy = Nothing
            requestDir_X64.Credentials = New NetworkCredential(ID, pass)
            requestDir_X64.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim Sr_X64 As New StreamReader(requestDir_X64.GetResponse.GetResponseStream)
            Dim Listar_X64 As String = Sr_X64.ReadToEnd()
            Sr_X64.Close()
            requestDir_X64 = Nothing
            If Trim(Validar(Listar_X64)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
                Tabla = Split(Listar_X64, vbCrLf)
                For I = 0 To UBound(Tabla)
                    Dato1 = Valor(Mid(Tabla(I), 33, 11))
                    Dato2 = Trim(Mid(Tabla(I), 58, 100))
                    Tamano_Total = Tamano_Total + Valor(Dato1)
                    If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                    For K = 1 To LIMITE_ARCHIVOS
                        If Tabla_Archivos(K) = "" Then
                            If Trim(Dato2) <> "" Then
                                Dato2 = "X64/" & Dato2
                            End If
                            Tabla_Archivos(K) = Dato2
                            Exit For
                        End If
                    Next K
                Next I
            End If

            Dim requestDir_X86 As FtpWebRequest
            requestDir_X86 = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/SOFTGES/X86/*.*"), FtpWebRequest)
            requestDir_X86.Proxy = Nothing
            requestDir_X86.Credentials = New NetworkCredential(ID, pass)
            requestDir_X86.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim Sr_X86 As New StreamReader(requestDir_X86.GetResponse.GetResponseStream)
            Dim Listar_X86 As String = Sr_X86.ReadToEnd()
            Sr_X86.Close()
            requestDir_X86 = Nothing
            If Trim(Validar(Listar_X86)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
                Tabla = Split(Listar_X86, vbCrLf)
                For I = 0 To UBound(Tabla)
                    Dato1 = Valor(Mid(Tabla(I), 33, 11))
                    Dato2 = Trim(Mid(Tabla(I), 58, 100))
                    Tamano_Total = Tamano_Total + Valor(Dato1)
                    If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                    For K = 1 To LIMITE_ARCHIVOS
                        If Tabla_Archivos(K) = "" Then
                            If Trim(Dato2) <> "" Then
                                Dato2 = "X86/" & Dato2
                            End If
                            Tabla_Archivos(K) = Dato2
                            Exit For
                        End If
                    Next K
                    ' The warning shows when the entry just stored landed in the last slot, index
                    ' 1000; entries listed after that find no free slot and are dropped.
                    If K = LIMITE_ARCHIVOS Then MsgBox("Atención: Se ha llegado al límite admitido de archivos.", vbInformation, "Información")
                Next I
            End If
        End If

        ' Modules 1 and 2 also receive the shared folder's files. Top-level files are stored as
        ' "FOLDER~name" and install into the module folder root; files in its same-named subfolder
        ' are stored as "FOLDER~FOLDER/name" and install into that subfolder.
        If Modulo = "SOFTGES" Or Modulo = "SOFTTRAN" Then
            Dim requestDirAi As FtpWebRequest
            requestDirAi = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/RENLENIATBAI/*.*"), FtpWebRequest)
            requestDirAi.Proxy = Nothing
            requestDirAi.Credentials = New NetworkCredential(ID, pass)
            requestDirAi.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim SrAi As New StreamReader(requestDirAi.GetResponse.GetResponseStream)
            Dim ListarAi As String = SrAi.ReadToEnd()
            SrAi.Close()
            requestDirAi = Nothing
            If Trim(Validar(ListarAi)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
                Tabla = Split(ListarAi, vbCrLf)
                For I = 0 To UBound(Tabla)
                    Dato1 = Valor(Mid(Tabla(I), 33, 11))
                    Dato2 = Trim(Mid(Tabla(I), 58, 100))
                    Tamano_Total = Tamano_Total + Valor(Dato1)
                    If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                    For K = 1 To LIMITE_ARCHIVOS
                        If Tabla_Archivos(K) = "" Then
                            If Trim(Dato2) <> "" Then
                                Tabla_Archivos(K) = "RENLENIATBAI~" & Dato2
                                Exit For
                            End If
                        End If
                    Next K
                    If K = LIMITE_ARCHIVOS Then MsgBox("Atención: Se ha llegado al límite admitido de archivos.", vbInformation, "Información")
                Next I
            End If

            Dim requestDirAi_2 As FtpWebRequest
            requestDirAi_2 = CType(WebRequest.Create("ftp://ftp.updates.example/httpdocs/Renlenia_Update/RENLENIATBAI/RENLENIATBAI/*.*"), FtpWebRequest)
            requestDirAi_2.Proxy = Nothing
            requestDirAi_2.Credentials = New NetworkCredential(ID, pass)
            requestDirAi_2.Method = WebRequestMethods.Ftp.ListDirectoryDetails
            Dim SrAi_2 As New StreamReader(requestDirAi_2.GetResponse.GetResponseStream)
            Dim ListarAi_2 As String = SrAi_2.ReadToEnd()
            SrAi_2.Close()
            requestDirAi_2 = Nothing
            If Trim(Validar(ListarAi_2)) <> "" Then       'Si retorna cadena vacía, es que no hay fichero Bat.
                Tabla = Split(ListarAi_2, vbCrLf)
                For I = 0 To UBound(Tabla)
                    Dato1 = Valor(Mid(Tabla(I), 33, 11))
                    Dato2 = Trim(Mid(Tabla(I), 58, 100))
                    Tamano_Total = Tamano_Total + Valor(Dato1)
                    If Trim(Dato2) <> "" Then Numero_Archivos = Numero_Archivos + 1
                    For K = 1 To LIMITE_ARCHIVOS
                        If Tabla_Archivos(K) = "" Then
                            If Trim(Dato2) <> "" Then
                                Dato2 = "RENLENIATBAI/" & Dato2
                                Tabla_Archivos(K) = "RENLENIATBAI~" & Dato2
                                Exit For
                            End If
                        End If
                    Next K
                    If K = LIMITE_ARCHIVOS Then MsgBox("Atención: Se ha llegado al límite admitido de archivos.", vbInformation, "Información")
                Next I
            End If

        End If
        Tamano_Parcial = 0
        ' Sizes are in bytes and shown in whole megabytes: for example 52,428,800 bytes gives
        ' 52428800 / 1024 / 1024 = 50, displayed as "50 Mb".
        lblMegas.Text = Format(Tamano_Total / 1024 / 1024, "#,##0") & " Mb"
        DoEvents()
        Deshabilitar_Botones()

        Barra.Minimum = 0
        Barra.Maximum = CInt(Tamano_Total)
        Barra.Value = 0
        Barra.Visible = True
        DoEvents()
        Etapa = "04"
        ' Downloads every listed entry in table order and stops at the first empty slot. Each file
        ' gets up to five attempts; after the fifth failure the log is uploaded and the
        ' application ends.
        For I = 1 To LIMITE_ARCHIVOS
            If Tabla_Archivos(I) = "" Then Exit For
            Etapa = "04" & "x" & I & " " & Tabla_Archivos(I)
            Leyenda.Text = Modulo & " - Descargando módulo " & I & " de " & Numero_Archivos & " del servidor..."
            Grabar_Traza(Modulo & " - Descargando módulo (" & Tabla_Archivos(I) & ") " & I & " de " & Numero_Archivos & " del servidor...")
            DoEvents()
            Intentos = 0

reintenta_download:
            Dim ArchivoAdescargar As String
            Dim DonDebeQuedar As String
            ' A plain entry downloads from the module's server folder and is saved under the
            ' module's staging folder, with "/" turned into "\" for the local path.
            ArchivoAdescargar = "ftp://ftp.updates.example/httpdocs/Renlenia_Update/" & Modulo & "/" & Tabla_Archivos(I)
            DonDebeQuedar = "C:\Softseg\Renlenia_Update\" & Modulo & "\" & Tabla_Archivos(I)
            DonDebeQuedar = Replace(DonDebeQuedar, "/", "\")
            Dim SeparaDatos2() As String
            SeparaDatos2 = Split(Tabla_Archivos(I), "~")
            ' For a "FOLDER~path" entry, the prefix selects the server folder and only the part
            ' after "~" is kept. The table slot is rewritten to that part, so install and cleanup
            ' below see a plain relative path.
            If UBound(SeparaDatos2) > 0 Then
                ArchivoAdescargar = "ftp://ftp.updates.example/httpdocs/Renlenia_Update/" & SeparaDatos2(0) & "/" & SeparaDatos2(1)
                DonDebeQuedar = "C:\Softseg\Renlenia_Update\" & Modulo & "\" & SeparaDatos2(1)
                DonDebeQuedar = Replace(DonDebeQuedar, "/", "\")
                Tabla_Archivos(I) = SeparaDatos2(1)
            End If
            'Para evitar que se descargue de nuevo si existe.
            If System.IO.File.Exists(DonDebeQuedar) Then
                GoTo salta
            End If
            If Not DownLoad(ArchivoAdescargar, DonDebeQuedar) Then
                ' Intentos counts failures for this entry: failures 1 to 4 wait and retry from the
                ' label, and the fifth stops the update.
                Intentos = Intentos + 1
                If Intentos < 5 Then
                    Esperar(15)
                    GoTo reintenta_download
                Else
                    MsgBox("No se ha podido descargar " & Modulo & " del servidor.", vbInformation, "Información")
                    Grabar_Traza("No se ha podido descargar " & Tabla_Archivos(I) & " del servidor.")
                    Enviar_Informe()
                    End
                End If
            End If
salta:
        Next I
        Barra.Visible = False
        lblMegas.Text = ""
        Tamano_Parcial = 0

        Etapa = "06"
        Leyenda.Text = Modulo & " - Accediendo a las unidades ..."
        DoEvents()

        ' When a drive is picked in the combo box only that drive is updated; the empty choice
        ' updates every drive where Buscar_Directorio finds the module's program file.
        For Each Unidades As String In System.IO.Directory.GetLogicalDrives()
            If Trim(ComboBox1.Text) <> "" Then
                If Trim(UCase(Unidades)) <> Trim(UCase(ComboBox1.Text)) Then Continue For
            End If
            Dim Unidad_Programa As String = ""
            Unidad_Programa = Buscar_Directorio(Unidades)
            If Unidad_Programa <> "" Then
                Etapa = "07"
                Leyenda.Text = Modulo & " - Renombrando programa anterior en la unidad " & Unidades & " ..."
                Grabar_Traza(Leyenda.Text)
                ' The backup path mirrors each entry's relative path, so these subfolders must
                ' exist before installed files are renamed into them.
                If Not Directory.Exists(Unidades & "Renlenia_Bak") Then
                    MkDir(Unidades & "Renlenia_Bak")
                End If
                If Not Directory.Exists(Unidades & "Renlenia_Bak\x64") Then
                    MkDir(Unidades & "Renlenia_Bak\x64")
                End If
                If Not Directory.Exists(Unidades & "Renlenia_Bak\x86") Then
                    MkDir(Unidades & "Renlenia_Bak\x86")
                End If
                If Not Directory.Exists(Unidades & "Renlenia_Bak\RenleniaTBai") Then
                    MkDir(Unidades & "Renlenia_Bak\RenleniaTBai")
                End If
                If Not Directory.Exists(Unidades & "Renlenia_Bak\Doc_Crystal") Then
                    MkDir(Unidades & "Renlenia_Bak\Doc_Crystal")
                End If
                'Creamos los directorios x64, x86 y Doc_Crystal en Almacen
                If Modulo = "SOFTGES" Then
                    If Not Directory.Exists(Unidades & "Almacen\x64") Then
                        MkDir(Unidades & "Almacen\x64")
                    End If
                    If Not Directory.Exists(Unidades & "Almacen\x86") Then
                        MkDir(Unidades & "Almacen\x86")
                    End If
                    If Not Directory.Exists(Unidades & "Almacen\Doc_Crystal") Then
                        MkDir(Unidades & "Almacen\Doc_Crystal")
                    End If
                End If
                ' FileCopy does not create folders, so the module's target subfolders for shared
                ' and report files are created first.
                If Modulo = "SOFTTRAN" Or Modulo = "SOFTGES" Then
                    If Not Directory.Exists(Unidades & DIRECTORIO_MODULO & "\RENLENIATBAI") Then
                        MkDir(Unidades & DIRECTORIO_MODULO & "\RENLENIATBAI")
                    End If
                    If Not Directory.Exists(Unidades & DIRECTORIO_MODULO & "\Doc_Crystal") Then
                        MkDir(Unidades & DIRECTORIO_MODULO & "\Doc_Crystal")
                    End If
                End If
                For I = 1 To LIMITE_ARCHIVOS
                    'Renombrar ficheros con la fecha actual.
                    Etapa = "07x" & I & " " & Tabla_Archivos(I)
                    If Tabla_Archivos(I) = "" Then Exit For
                    DoEvents()
                    Intentos = 0
                    ' The conversion is written back into the shared table, so later drives and
                    ' the cleanup loops see backslash paths.
                    Tabla_Archivos(I) = Replace(Tabla_Archivos(I), "/", "\")

                    ' A file is installed when it already exists on the drive, or when it is a
                    ' DLL, an XSD, the synchronizer, or a report. Other new files that were
                    ' downloaded are not copied to a drive that lacks them.
                    If Dir(Unidades & DIRECTORIO_MODULO & "\" & Tabla_Archivos(I), vbNormal) <> "" Or UCase(Tabla_Archivos(I)) Like "*.DLL" Or UCase(Tabla_Archivos(I)) Like "*.XSD" Or UCase(Tabla_Archivos(I)) Like "*AIASYNC*" Or UCase(Tabla_Archivos(I)) Like "*DOC_CRYSTAL*" Then
                        Etapa = "07y" & I & " " & Tabla_Archivos(I)
                        Leyenda.Text = Modulo & " - Instalando archivo " & I & " en la unidad " & Unidades & " ..."
                        DoEvents()
                        If Dir(Unidades & DIRECTORIO_MODULO & "\" & Tabla_Archivos(I), vbNormal) <> "" Then
                            Etapa = "07.01.y." & I & " " & Tabla_Archivos(I)
                            Etapa = "07.02.y." & I & " " & Tabla_Archivos(I)
                            ' The existing file is moved into the backup folder with a timestamp
                            ' before its extension: for example "name.exe" becomes "name_" plus
                            ' the pattern yyyyMMddHHmmssfff plus ".exe". The milliseconds keep
                            ' names distinct between runs.
                            Fichero = Unidades & "Renlenia_Bak\" & Tabla_Archivos(I)

                            Etapa = "07.03.y." & I & " " & Tabla_Archivos(I)
                            Dim Extension As String
                            Extension = System.IO.Path.GetExtension(Fichero)
                            Fichero = Mid(Fichero, 1, Len(Fichero) - Len(Extension))
                            Fichero = Fichero & "_" & Format(Now, "yyyyMMddHHmmssfff") & Extension

                            Etapa = "07.04.y." & I & " " & Tabla_Archivos(I)
                            Dim Ejecutable As String
                            Ejecutable = Unidades & DIRECTORIO_MODULO & "\" & Tabla_Archivos(I)
                            Etapa = "07.05.y." & I & " " & Tabla_Archivos(I)
                            If File.Exists(Ejecutable) Then
                                If File.Exists(Fichero) Then
                                    Kill(Fichero)
                                End If
                                Rename(Ejecutable, Fichero)
                            End If
                            Etapa = "07.06.y." & I & " " & Tabla_Archivos(I)
                        End If

                        Etapa = "08.01.x." & I & " " & Tabla_Archivos(I)
                        Grabar_Traza(Leyenda.Text)
                        Etapa = "08.02.x." & I & " " & Tabla_Archivos(I)
                        Intentos = 0
                        Etapa = "08.03.x." & I & " " & Tabla_Archivos(I)
                        ' The staged file overwrites the installed one. If the target is locked,
                        ' error 70 sends control to the handler, which retries this same statement
                        ' once a second for up to 30 attempts.
                        FileCopy("C:\Softseg\Renlenia_Update\" & Modulo & "\" & Tabla_Archivos(I), Unidades & DIRECTORIO_MODULO & "\" & Tabla_Archivos(I))
                        Etapa = "08.04.x." & I & " " & Tabla_Archivos(I)
                    End If
                Next I

                'Aquí borramos los archivos de Doc_Crystal cuyo Codigo_fabricante no sea válido.
                If Modulo = "SOFTTRAN" Or Modulo = "SOFTGES" Then
                    Dim Cod_Fab As String
                    Dim Arch_Ver As String
                    ' The INI is read relative to the current directory, and "XXXXX" is the
                    ' default when the key is missing. Every report file whose name does not
                    ' contain the code read is deleted.
                    Cod_Fab = LeeINI(".\Soft95.ini", "Soft95", "Codigo", "XXXXX")
                    Arch_Ver = Dir(Unidades & DIRECTORIO_MODULO & "\Doc_Crystal\*.*", vbNormal)
                    While Arch_Ver <> ""
                        If Not (Arch_Ver Like "*" & Cod_Fab & "*") Then
                            Kill(Unidades & DIRECTORIO_MODULO & "\Doc_Crystal\" & Arch_Ver)
                        End If
                        Arch_Ver = Dir()
                    End While
                End If

                Etapa = "11"
                Leyenda.Text = Modulo & " - Revisando definición de bases de datos en la unidad " & Unidades & " ..."
                Grabar_Traza(Leyenda.Text)
                CurDir()
                ChDrive(Unidades)
                ' The post-install programs are started with relative paths and expect to run from
                ' inside the module folder.
                ChDir(Unidades & DIRECTORIO_MODULO)
                ' Modules 1 and 2 run the synchronizer with the AUTO argument and wait for it to
                ' exit before cleanup. Module 3 starts its program hidden through Shell, which
                ' returns without waiting.
                If Tipo_Modulo = "1" Then
                    Dim Archivo As New System.Diagnostics.Process
                    Archivo.StartInfo.FileName = ".\AIASYNC.EXE"
                    Archivo.StartInfo.Arguments = "AUTO"
                    Archivo.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
                    Archivo.Start()
                    Archivo.WaitForExit()
                End If

                If Tipo_Modulo = "2" Then
                    Dim Archivo3 As New System.Diagnostics.Process
                    Archivo3.StartInfo.FileName = ".\AIASYNC.EXE"
                    Archivo3.StartInfo.Arguments = "AUTO"
                    Archivo3.StartInfo.WindowStyle = ProcessWindowStyle.Maximized
                    Archivo3.Start()
                    Archivo3.WaitForExit()
                End If

                If Tipo_Modulo = "3" Then
                    Shell(Unidades & DIRECTORIO_MODULO & "\Softarch.exe AUTO", vbHide)
                End If

                If Trim(Unidades) <> "" Then

                    Etapa = "12"
                    Leyenda.Text = Modulo & " - Removiendo copias históricas de la unidad " & Unidades & " ..."
                    Grabar_Traza(Leyenda.Text)
                    ' Backed-up executables with names longer than 16 characters are deleted when
                    ' their last access time is more than six months before now, compared as
                    ' yyyyMMdd numbers.
                    Fichero = Dir(Unidades & "Renlenia_Bak\*.exe", vbNormal)
                    While Fichero <> ""
                        Etapa = "13"
                        If Len(Fichero) > 16 Then
                            Etapa = "14"
                            FecBAK = Mid(Fichero, Len(Fichero) - 20, 8)
                            FecBAK = Format(File.GetLastAccessTime(Unidades & "Renlenia_Bak\" & Fichero), "yyyyMMdd")
                            If Valor(FecBAK) < Valor(Format(DateAdd("M", -6, Now), "yyyyMMdd")) Then
                                Etapa = "15"
                                Grabar_Traza("Eliminando archivo BAK: " & Unidades & "Renlenia_Bak\" & Fichero)
                                Kill(Unidades & "Renlenia_Bak\" & Fichero)
                            End If
                        End If
                        Etapa = "16"
                        Fichero = Dir()
                    End While
                    Etapa = "17"
                End If

                'BORRADO DE FICHEROS VIEJOS EN LA UNIDAD Y DIRECTORIO
                Etapa = "51"
                Leyenda.Text = Modulo & " - Removiendo copias de RENLENIA de la unidad " & Unidades & " ..."
                ' For each installed name ending in ".EXE", the pattern "name_*.exe" finds older
                ' versioned copies in the module folder. For other names the pattern is the name
                ' itself.
                For I = 1 To LIMITE_ARCHIVOS
                    Etapa = "52"
                    If Tabla_Archivos(I) = "" Then Exit For
                    Dim NombreReadaptado As String
                    Dim UltimoFichero As String
                    Dim VersionUltimoFichero As String
                    NombreReadaptado = Tabla_Archivos(I)
                    UltimoFichero = Dir(Unidades & DIRECTORIO_MODULO & "\" & Replace(UCase(NombreReadaptado), ".EXE", "_*.exe"), vbNormal)
                    While UltimoFichero <> ""
                        Etapa = "53"
                        ' The six characters after the first "_" are read as a yyMMdd number: for
                        ' example "PROG_123456.exe" yields 123456. Values below 100000 are
                        ' skipped, and values older than six months before now are deleted.
                        VersionUltimoFichero = Mid(UltimoFichero, InStr(UltimoFichero, "_") + 1, 6)
                        If Valor(VersionUltimoFichero) < 100000 Then
                            GoTo siguiente_3
                        End If
                        If Valor(VersionUltimoFichero) < Valor(Format(DateAdd("M", -6, Now), "yyMMdd")) Then
                            Etapa = "54"
                            Grabar_Traza("Eliminando archivo: " & Unidades & DIRECTORIO_MODULO & "\" & UltimoFichero)
                            Kill(Unidades & DIRECTORIO_MODULO & "\" & UltimoFichero)
                        End If
siguiente_3:
                        UltimoFichero = Dir()
                    End While
                Next
                Etapa = "55"
                'FIN DE BORRADO DE FICHEROS VIEJOS EN LA UNIDAD Y DIRECTORIO
            End If
        Next
        Flecha(Me)
        Grabar_Traza("Proceso de actualización finalizado satisfactoriamente.")
        Grabar_Traza(New String("-", 200))
        Log_Error.Enviar_Datos_Api_Renlenia_Detalle("ACTUALIZACION", "Proceso de actualización finalizado satisfactoriamente: " & Modulo, "OblaVel")
        ' Existe is set only by the error handler, so any handled error leaves the uploaded log
        ' marked NOOK.
        If Not Existe Then Resultado_Proceso = "OK"
        Enviar_Informe()

        Habilitar_Botones()
        Exit Sub

ERR_ACTUALIZAR:
        ' Error 70 (permission denied, such as a locked file) is retried up to 30 times with a
        ' one-second wait, and Resume repeats the failing statement. Intentos is shared with the
        ' download retries and reset before each download and copy.
        If Err.Number = 70 Then
            Intentos = Intentos + 1
            If Intentos < 30 Then
                Esperar(1)
                Resume
            End If
        End If
        ' Any other error, or a lock that lasts through all retries, is shown, logged and reported
        ' with the stage code. Resume Next then continues the update with the statement after the
        ' one that failed.
        Existe = True
        Habilitar_Botones()
        Flecha(Me)
        Dim Texto As String
        Texto = "Ha surgido un problema en el proceso " & Etapa & " a la hora de actualizar el ERP. " & vbLf & "Código: " & Err.Number & " - " & Err.Description & " > " & Leyenda.Text & ". Tome nota de este dato y remítalo a RENLENIA por email."
        MsgBox(Texto, vbInformation, "Información")
        Grabar_Traza(Texto)
        Log_Error.Enviar_Datos_Api_Renlenia_Detalle("ACTUALIZACION", Texto, "OblaVel")
        Resume Next

    End Sub

    ''' <summary>
    ''' Appends one line to the run log, opening and closing file number 69 each time so the file is
    ''' never left open. The user name is padded or cut to ten characters: for example "jo" becomes
    ''' "jo" followed by eight spaces.
    ''' </summary>
    Private Sub Grabar_Traza(Texto As String)
        Dim LogLine As String
        FileOpen(69, Nombre_Informe, OpenMode.Append)
        LogLine = Mid(Environment.UserName & Space(20), 1, 10) & " " & Format(Now, "dd/MM/yyyy HH:mm:ss") & " " & Texto
        PrintLine(69, LogLine)
        FileClose(69)
    End Sub

    ''' <summary>
    ''' Uploads the run log to the module's Log folder on the server, named by time, client and
    ''' result. An empty client name becomes "99999". Hyphens and slashes are removed, and dots and
    ''' commas become underscores: "A.B, S-L" becomes "A_B_ SL".
    ''' </summary>
    Private Sub Enviar_Informe()
        On Error Resume Next
        Dim Archivo_nombre_cliente As String
        Archivo_nombre_cliente = Nombre_Cliente
        If Trim(Archivo_nombre_cliente) = "" Then Archivo_nombre_cliente = "99999"
        Archivo_nombre_cliente = Replace(Archivo_nombre_cliente, "-", "")
        Archivo_nombre_cliente = Replace(Archivo_nombre_cliente, "/", "")
        Archivo_nombre_cliente = Replace(Archivo_nombre_cliente, ".", "_")
        Archivo_nombre_cliente = Replace(Archivo_nombre_cliente, ",", "_")
        UpLoad(Nombre_Informe, Nombre_Ftp & "Renlenia_Update/" & Modulo & "/Log/" & Format(Now, "yyyyMMddHHmmss") & "_" & Archivo_nombre_cliente & "_" & Resultado_Proceso & ".log")
    End Sub

    ''' <summary>
    ''' Sends a whole local file to the given FTP URL in a single write. A failure shows a message,
    ''' reports it through FError_Clase and ends the application.
    ''' </summary>
    Private Sub UpLoad(ByVal Archivo_Origen As String, ByVal Archivo_Destino As String)
        Dim Archivo() As Byte
        Dim request As System.Net.FtpWebRequest
        Dim Flujo As Stream
        Application.DoEvents()

        request = CType(WebRequest.Create(Archivo_Destino), FtpWebRequest)
        request.Proxy = Nothing
        request.Credentials = New NetworkCredential(ID, pass)
        request.Method = WebRequestMethods.Ftp.UploadFile
        Try
            Archivo = IO.File.ReadAllBytes(Archivo_Origen)
            Flujo = request.GetRequestStream
            Flujo.Write(Archivo, 0, Archivo.Length)
            Flujo.Close()
            Flujo.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message & ". El Archivo " & Archivo_Origen & " del módulo " & Modulo & " no pudo ser enviado, inténtelo en otro momento.")
            Dim Log_Error As New FError_Clase
            Log_Error.Enviar_Datos_Api_Renlenia_Detalle("ACTUALIZACION", "Error al cargar: " & ex.Message & " (" & Archivo_Origen & " a " & Archivo_Destino & ")", "OblaVel")
            End
        End Try
        request = Nothing

    End Sub
    ''' <summary>
    ''' Streams one FTP file to disk in 2 KB blocks and returns True on success. On any exception it
    ''' returns False, deletes the partial file and logs the error, so a retry always starts from an
    ''' empty file.
    ''' </summary>
    Private Function DownLoad(ByVal Archivo_Origen As String, ByVal Archivo_Destino As String) As Boolean
        DownLoad = True
        Dim request As System.Net.FtpWebRequest
        Application.DoEvents()

        request = CType(WebRequest.Create(Archivo_Origen), FtpWebRequest)
        request.Proxy = Nothing
        request.Credentials = New NetworkCredential(ID, pass)
        request.Method = WebRequestMethods.Ftp.DownloadFile
        Try
            Using response As FtpWebResponse = CType(request.GetResponse(), FtpWebResponse)
                Using Flujo As Stream = response.GetResponseStream

                    Using fs As New FileStream(Archivo_Destino, FileMode.Create)
                        Dim buffer(2047) As Byte
                        Dim readCount As Integer = 0
                        Do
                            readCount = Flujo.Read(buffer, 0, buffer.Length)
                            fs.Write(buffer, 0, readCount)
                        Loop While Not readCount = 0
                        Flujo.Close()
                        fs.Flush()
                        fs.Close()
                    End Using
                    Flujo.Close()
                End Using
                response.Close()
            End Using
        Catch ex As Exception
            DownLoad = False
            If File.Exists(Archivo_Destino) Then File.Delete(Archivo_Destino)
            Grabar_Traza("Error al descargar: " & ex.Message & " (" & Archivo_Origen & " a " & Archivo_Destino & ")")
            Dim Log_Error As New FError_Clase
            Log_Error.Enviar_Datos_Api_Renlenia_Detalle("ACTUALIZACION", "Error al descargar: " & ex.Message & " (" & Archivo_Origen & " a " & Archivo_Destino & ")", "OblaVel")
        End Try
        request = Nothing

        ' Only successful downloads add to the progress total, and the bar is moved only while the
        ' total stays below its maximum, because setting a value above Maximum is rejected.
        If DownLoad Then Tamano_Parcial = Tamano_Parcial + FileLen(Archivo_Destino)
        If Tamano_Parcial < Barra.Maximum Then Barra.Value = CInt(Tamano_Parcial)
        lblMegas.Text = Format(Tamano_Parcial / 1024 / 1024, "#,##0") & " Mb de " & Format(Tamano_Total / 1024 / 1024, "#,##0") & " Mb"

    End Function

    ''' <summary>
    ''' Returns the first file in the module folder whose name starts with the module name followed
    ''' by a dot, or "" when none exists. Actualizar treats "" as "module not installed on this
    ''' drive".
    ''' </summary>
    Private Function Buscar_Directorio(ByVal Unidad As String) As String
        'Buscar el directorio donde está instalado el módulo, sólo
        'si hay archivos del módulo en dicho directorio.
        On Error Resume Next
        Dim Archivo As String
        Buscar_Directorio = ""

        ' For this value of Modulo, the program file of the host folder is searched for instead of
        ' a file named after the module.
        If Modulo = "Conexion_Renlenia" Then
            If UCase(DIRECTORIO_MODULO) = "ALMACEN" Then
                Archivo = Dir(Unidad & DIRECTORIO_MODULO & "\Softges.*", vbNormal)
            Else
                Archivo = Dir(Unidad & DIRECTORIO_MODULO & "\Softtran.*", vbNormal)
            End If
        Else
            Archivo = Dir(Unidad & DIRECTORIO_MODULO & "\" & Modulo & ".*", vbNormal)
        End If
        Buscar_Directorio = Archivo
        Exit Function
    End Function

    ''' <summary>
    ''' Force-terminates every running process with the given name.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Dim Soft_95() As Process
        Soft_95 = Process.GetProcessesByName("Softtran")
        Dim Cuenta As Integer
        For Cuenta = 0 To Soft_95.Length() - 1
            Soft_95(Cuenta).Kill()
        Next Cuenta

    End Sub

    Private Sub Fecha_Click(sender As Object, e As EventArgs) Handles Fecha.Click

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged

    End Sub
End Class
