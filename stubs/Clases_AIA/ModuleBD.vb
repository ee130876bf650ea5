' Stand-in for the maker's Clases_AIA and Clases_AIATrans libraries (built into both): the
' connection strings that OblaVel's ModBD hands them.
Public Module ModuleBD
    Public CONEXIONSQL As String
    Public CONEXIONSQLSALVIV As String
    Public CONEXIONSQLDATA As String
    Public CONEXIONSQLDATAX As String
    Public CONEXIONSQLSOFTCON As String
    Public CONEXIONSQLHORAS As String
    Public CONEXIONTBAI As String
End Module
