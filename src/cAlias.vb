''' <summary>A program alias (ALIAS:xxxxxxxxxxx on the command line) and its connection.</summary>
Public Class cAlias
    Public Property Codigo As String = ""
    Public Property Conexion As String = ""

    ''' <summary>The alias with that code; an empty Codigo when there is none.</summary>
    Public Function nGet(ByVal cCodigo As String) As cAlias
        Dim o As New cAlias
        Dim dt = LANNOVIA_CONEX.Consulta("SELECT Codigo, Conexion FROM Alias WHERE Codigo = @p0", cCodigo)
        If dt.Rows.Count > 0 Then
            o.Codigo = dt.Rows(0)("Codigo").ToString
            o.Conexion = dt.Rows(0)("Conexion").ToString
        End If
        Return o
    End Function
End Class
