' A total of the list grid's footer: TipoTotal 0 sums and 1 counts column Columna, shown with Mascara.
Public Class TotalGrilla
    Public Property TipoTotal As Integer = 0
    Public Property Columna As Integer = 0
    Public Property Mascara As String = ""
End Class
