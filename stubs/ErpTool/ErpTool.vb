Imports System.IO

' Stand-in for the ERP's own tools that OblaVel runs after an update (AIASYNC.EXE AUTO for
' SoftTran and SoftGes, Softarch.exe AUTO for SoftCon). The sample FTP root serves it under
' those names; it only appends its own file name and its arguments to ErpTool.log in its
' current folder.
Module ErpTool
    Sub Main(ByVal Argumentos As String())
        Dim Nombre As String = Path.GetFileName(Reflection.Assembly.GetEntryAssembly().Location)
        File.AppendAllText("ErpTool.log", Nombre & " " & String.Join(" ", Argumentos) & vbCrLf)
    End Sub
End Module
