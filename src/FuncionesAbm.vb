' Helpers of the data-entry base form.
Public Module FuncionesAbm
    ' Puts an empty first row in a combo's list, so no value can be chosen.
    Public Sub LlenarConRegVacio(ByVal dt As DataTable)
        Dim r = dt.NewRow()
        For Each c As DataColumn In dt.Columns
            If c.DataType Is GetType(String) Then r(c) = ""
        Next
        dt.Rows.InsertAt(r, 0)
    End Sub
End Module
