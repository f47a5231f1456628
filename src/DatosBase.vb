''' <summary>
''' Reads and writes the records of the data classes: a record's public properties are the
''' columns of its table with the same names. Values always go as parameters.
''' </summary>
Public Class cDatos

    ''' <summary>The first row of the query as a T; a new, empty T when there is none.</summary>
    Public Shared Function Leer(Of T As New)(ByVal sql As String, ParamArray valores() As Object) As T
        Dim l = Lista(Of T)(sql, valores)
        Return If(l.Count > 0, l(0), New T)
    End Function

    Public Shared Function Lista(Of T As New)(ByVal sql As String, ParamArray valores() As Object) As List(Of T)
        Dim l As New List(Of T)
        For Each r As DataRow In LANNOVIA_CONEX.Consulta(sql, valores).Rows
            Dim o As New T
            For Each c As DataColumn In r.Table.Columns
                Dim p = GetType(T).GetProperty(c.ColumnName)
                If p IsNot Nothing AndAlso p.CanWrite AndAlso Not IsDBNull(r(c)) Then p.SetValue(o, CTypeDynamic(r(c), p.PropertyType))
            Next
            l.Add(o)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Inserts the record (bAlta) or updates the row with the same key columns (cClaves, comma
    ''' separated); only the table's columns that the record has are written. "0" or the error.
    ''' </summary>
    Public Shared Function Grabar(ByVal cTabla As String, ByVal cClaves As String, ByVal o As Object, ByVal bAlta As Boolean) As String
        Try
            Dim cols As New List(Of String), vals As New List(Of Object)
            For Each c As DataColumn In LANNOVIA_CONEX.Consulta("SELECT * FROM " & cTabla & " WHERE 1 = 0").Columns
                Dim p = o.GetType().GetProperty(c.ColumnName)
                If p IsNot Nothing Then
                    cols.Add(c.ColumnName)
                    vals.Add(p.GetValue(o))
                End If
            Next
            Dim sql As String
            If bAlta Then
                sql = "INSERT INTO " & cTabla & " (" & String.Join(", ", cols) & ") VALUES (" &
                      String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")"
            Else
                sql = "UPDATE " & cTabla & " SET " & String.Join(", ", cols.Select(Function(c, i) c & " = @p" & i)) &
                      " WHERE " & String.Join(" AND ", cClaves.Split(","c).Select(Function(k) k & " = @p" & cols.IndexOf(k)))
            End If
            LANNOVIA_CONEX.Ejecuta(sql, vals.ToArray())
            Return "0"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Shared Function Contar(ByVal sql As String, ParamArray valores() As Object) As Integer
        Return CInt(LANNOVIA_CONEX.Escalar(sql, valores))
    End Function
End Class
