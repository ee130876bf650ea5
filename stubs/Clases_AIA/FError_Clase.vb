Imports System.IO

' Stand-in for the maker's Clases_AIA library: instead of calling the maker's web API, each
' message is appended as a dated line to Api_Renlenia.log beside Clases_Aia.dll.
Public Class FError_Clase
    Public Sub Enviar_Datos_Api_Renlenia_Detalle(ByVal Tipo As String, ByVal Texto As String, ByVal Programa As String)
        Dim Carpeta As String = Path.GetDirectoryName(GetType(FError_Clase).Assembly.Location)
        File.AppendAllText(Path.Combine(Carpeta, "Api_Renlenia.log"),
            Format(Now, "dd/MM/yyyy HH:mm:ss") & vbTab & Tipo & vbTab & Texto & vbTab & Programa & vbCrLf)
    End Sub
End Class
