' Stand-in for Visual Basic's ChDrive, which fails here for every drive. The one drive "/" is
' always the current one, so changing to it changes nothing. Being in the global namespace,
' this module is found before Microsoft.VisualBasic's, so OblaVel's own calls reach it.
Public Module Unidad_Actual
    Public Sub ChDrive(ByVal Drive As String)
    End Sub
End Module
