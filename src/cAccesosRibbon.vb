''' <summary>A ribbon item registered in the options table.</summary>
Public Class cOpcionesMenu
    Public Property Name As String = ""
    Public Property Enable As Boolean = True
    Public Property IdForm As Integer = 0
End Class

''' <summary>A user's permission on a ribbon item.</summary>
Public Class cAccesoRibbon
    Public Property cName As String = ""
    Public Property IdForm As Integer = 0
    Public Property Permiso As Integer = 0
End Class

''' <summary>
''' The ribbon's items in the options table, and the users' permissions on them.
''' </summary>
Public Class cAccesosRibbon

    Public Function nAlt(ByVal oItem As cOpcionesMenu, ByVal nUsuario As Integer, ByVal nForm As Integer) As String
        LANNOVIA_CONEX.Ejecuta("INSERT INTO OpcionesMenu (Name, Enable, IdForm) VALUES (@p0, @p1, @p2) " &
            "ON CONFLICT(Name) DO UPDATE SET Enable = excluded.Enable, IdForm = CASE WHEN excluded.IdForm <> 0 THEN excluded.IdForm ELSE IdForm END",
            oItem.Name, If(oItem.Enable, 1, 0), oItem.IdForm)
        Return "0"
    End Function

    ''' <summary>Each item that opens a screen of the forms list takes that screen's number.</summary>
    Public Sub nAsignaNroFormularioRibbon()
        LANNOVIA_CONEX.Ejecuta("UPDATE OpcionesMenu SET IdForm = (SELECT f.Id FROM Formularios f WHERE f.Opcion = OpcionesMenu.Name) " &
            "WHERE EXISTS (SELECT 1 FROM Formularios f WHERE f.Opcion = OpcionesMenu.Name)")
    End Sub

    Public Function nObtieneRibAccesxUsuario(ByVal nUsuario As Integer) As List(Of Object)
        Dim lista As New List(Of Object)
        For Each dr As DataRow In LANNOVIA_CONEX.Consulta("SELECT a.cName, o.IdForm, a.Permiso FROM Accesos a JOIN OpcionesMenu o ON o.Name = a.cName WHERE a.Usuario = @p0", nUsuario).Rows
            lista.Add(New cAccesoRibbon With {.cName = dr("cName").ToString, .IdForm = CInt(dr("IdForm")), .Permiso = CInt(dr("Permiso"))})
        Next
        Return lista
    End Function
End Class

''' <summary>Permission rows of every user.</summary>
Public Class cMiscellaneous

    ''' <summary>Gives every user a permission row, allowed, for each screen and ribbon item that has none.</summary>
    Public Sub GeneraPermisosxUsuario(ByVal nVersion As Integer)
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Accesos (Usuario, IdForm, cName, Permiso) SELECT u.Usuario, f.Id, '', 1 FROM Usuarios u, Formularios f " &
            "WHERE NOT EXISTS (SELECT 1 FROM Accesos a WHERE a.Usuario = u.Usuario AND a.IdForm = f.Id AND a.cName = '')")
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Accesos (Usuario, IdForm, cName, Permiso) SELECT u.Usuario, 0, o.Name, 1 FROM Usuarios u, OpcionesMenu o " &
            "WHERE NOT EXISTS (SELECT 1 FROM Accesos a WHERE a.Usuario = u.Usuario AND a.cName = o.Name)")
    End Sub
End Class

''' <summary>Master-data processes of the program's upgrades.</summary>
Public Class cProgMaestros

    ''' <summary>The transaction items inherit each user's permission on the screen they open.</summary>
    Public Sub AsignaPermisosModulosTransaccionalesHeredados()
        LANNOVIA_CONEX.Ejecuta("UPDATE Accesos SET Permiso = (SELECT f.Permiso FROM Accesos f JOIN OpcionesMenu o ON o.IdForm = f.IdForm " &
            "WHERE o.Name = Accesos.cName AND f.Usuario = Accesos.Usuario AND f.cName = '') WHERE cName <> '' AND EXISTS (SELECT 1 FROM Accesos f " &
            "JOIN OpcionesMenu o ON o.IdForm = f.IdForm WHERE o.Name = Accesos.cName AND f.Usuario = Accesos.Usuario AND f.cName = '')")
    End Sub
End Class
