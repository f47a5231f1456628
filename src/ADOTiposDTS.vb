' Records handed between the data-entry base form and its data classes.
Public Module ADOTiposDTS
    ' Forms-table entry: number, account form number, class name and title.
    Public Class dtsFormulario
        Public Property Id As Integer = 0
        Public Property NroCue As Integer = 0
        Public Property name As String = ""
        Public Property nomform As String = ""
    End Class

    ' Header of a saved grid view: its number and the form key it belongs to.
    Public Class dtsVistaCab
        Public Property Id As Integer = 0
        Public Property IdForm As Integer = 0
    End Class

    ' One column of a saved grid view.
    Public Class dtsVistaCue
        Public Property IdCab As Long = 0
        Public Property Columna As String = ""
        Public Property Orden As Integer = 0
        Public Property OrdenInicial As Integer = 0
        Public Property Visible As Boolean = True
    End Class
End Module
