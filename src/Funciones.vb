''' <summary>
''' Shared helpers of the screens: settings of the connected user, the skin, the current grid row,
''' and the forms list.
''' </summary>
Public Class Funciones

    ''' <summary>Setting nId of the user, or the general one (user 0) when the user has none.</summary>
    Public Shared Function GetParam(ByVal nId As Integer, ByVal nUsuario As Integer) As UserConnection
        Dim dt = LANNOVIA_CONEX.Consulta("SELECT Id, V01 FROM Parametros WHERE Id = @p0 AND Usuario IN (@p1, 0) ORDER BY Usuario DESC", nId, nUsuario)
        Dim o As New UserConnection
        If dt.Rows.Count > 0 Then
            o.Id = CInt(dt.Rows(0)("Id"))
            o.V01 = dt.Rows(0)("V01").ToString
        End If
        Return o
    End Function

    Public Shared Function GLOParam(ByVal nId As Integer) As UserConnection
        Return GetParam(nId, 0)
    End Function

    ''' <summary>Gives back the connected user's skin.</summary>
    Public Shared Sub CambiaSkins(ByRef cSkin As String)
        cSkin = CStr(If(LANNOVIA_CONEX.Escalar("SELECT ValorSkin FROM Usuarios WHERE Usuario = @p0", MyGlobal.UserConnected), ""))
    End Sub

    ''' <summary>The focused row of the grid's main view, or Nothing.</summary>
    Public Shared Function DevuelveFila(ByVal oGrid As Object) As DataRowView
        Dim oVista = oGrid.Views(0)
        If oVista.FocusedRowHandle < 0 Then Return Nothing
        Return oVista.GetDataRow(oVista.FocusedRowHandle).Table.DefaultView(oVista.FocusedRowHandle)
    End Function

    ''' <summary>Entry nId of the forms list.</summary>
    Public Function nGet(ByVal nId As Integer) As UserConnection
        Dim dt = LANNOVIA_CONEX.Consulta("SELECT Id, formref FROM Formularios WHERE Id = @p0", nId)
        Dim o As New UserConnection
        If dt.Rows.Count > 0 Then
            o.Id = CInt(dt.Rows(0)("Id"))
            o.formref = CInt(dt.Rows(0)("formref"))
        End If
        Return o
    End Function
End Class
