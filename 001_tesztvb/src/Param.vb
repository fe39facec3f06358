''' <summary>
''' An entry of Main's parameter list (Main.params); Main keeps the list and reads no member of it.
''' </summary>
Public Class Param
End Class
