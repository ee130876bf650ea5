Imports System.IO

''' <summary>
''' General routines and globals that the form and ModBD call unqualified.
''' </summary>
Public Module Funciones
    ' Read by ModBD: with the accounting in the ERP database, SoftCon's strings reuse CONEXIONSQL.
    Public Sw_Conta_Aia As Boolean
    ' Installation code, the suffix of the AIAGD catalog in Iniciar_BD_GD.
    Public GLOBAL_IDINSTALACION As String = ""

    ' Reads Clave of [Seccion] from an INI file as Windows does: names in any case, blanks and
    ' surrounding quotes dropped, Defecto where the file, section or key is missing.
    Public Function LeeINI(ByVal Archivo As String, ByVal Seccion As String, ByVal Clave As String, ByVal Defecto As String) As String
        If Not File.Exists(Archivo) Then Return Defecto
        Dim En_Seccion As Boolean = False
        For Each Linea As String In File.ReadAllLines(Archivo, System.Text.Encoding.Default)
            Linea = Trim(Linea)
            If Linea.StartsWith("[") Then
                En_Seccion = (UCase(Trim(Mid(Linea, 2, InStr(Linea & "]", "]") - 2))) = UCase(Seccion))
            ElseIf En_Seccion And InStr(Linea, "=") > 0 Then
                If UCase(Trim(Left(Linea, InStr(Linea, "=") - 1))) = UCase(Clave) Then
                    Dim Dato As String = Trim(Mid(Linea, InStr(Linea, "=") + 1))
                    If Len(Dato) > 1 And Dato.StartsWith("""") And Dato.EndsWith("""") Then Dato = Mid(Dato, 2, Len(Dato) - 2)
                    Return Dato
                End If
            End If
        Next
        Return Defecto
    End Function

    ' The text of a value, "" for Nothing or DBNull.
    Public Function Validar(ByVal Dato As Object) As String
        If Dato Is Nothing OrElse IsDBNull(Dato) Then Return ""
        Return Dato.ToString()
    End Function

    ' The number at the start of a text, 0 where it holds none.
    Public Function Valor(ByVal Dato As Object) As Double
        Return Val(Validar(Dato))
    End Function

    Public Sub DoEvents()
        Application.DoEvents()
    End Sub

    Public Sub Reloj(ByVal Formulario As Form)
        Formulario.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub Flecha(ByVal Formulario As Form)
        Formulario.Cursor = Cursors.Default
    End Sub

    ' Waits the given seconds while the window keeps answering.
    Public Sub Esperar(ByVal Segundos As Double)
        Dim Fin As Date = Now.AddSeconds(Segundos)
        Do While Now < Fin
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
    End Sub
End Module
