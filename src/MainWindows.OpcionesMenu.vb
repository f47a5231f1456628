Partial Class MainWindows
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each cOpcionesMenu built here goes to cAccesosRibbon.nAlt with the same arguments, 999 and
    ''' 0. Each call's return value replaces the previous one in objCad.
    ''' </summary>
    Private Sub RegistrarOpcionesMenu()
        Dim objCad = "0"
        Dim objItem As New cOpcionesMenu
        Dim objParams As New cAccesosRibbon

        For Each objPage In MyRibbon.Pages
            For Each objGroup In objPage.Groups
                ' The walk is per link, not per item, so an item linked into two groups is sent
                ' twice.
                For Each objLink In objGroup.ItemLinks
                    'Creamos un nuevo objeto donde se almacenan 
                    'los parametros del texto, id, activo, visible, ...
                    Dim objCurrItem = objLink.Item
                    objItem = New cOpcionesMenu
                    objItem.Name = objCurrItem.Name
                    'Comprobamos si el menú está anulado
                    'En caso de estar anulado lo desactivamos
                    If objCurrItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never Then
                        ' Only Visibility Never counts as disabled, so items hidden before this
                        ' runs, such as by the permission pass, are sent with Enable False.
                        objItem.Enable = False
                    Else
                        objItem.Enable = True
                    End If

                    objCad = objParams.nAlt(objItem, 999, 0)
                Next
            Next
        Next

        ' The ribbon loop already sent these five buttons without an IdForm, and here they are
        ' sent again with one. The permission pass looks up 20007 and 20008 for the two adjustment
        ' buttons. The three order buttons share 20002.
        objItem = New cOpcionesMenu
        objItem.Name = "butTranVentAPos"
        objItem.Enable = True
        objItem.IdForm = 20007
        objCad = objParams.nAlt(objItem, 999, 0)

        objItem = New cOpcionesMenu
        objItem.Name = "butTranVentANeg"
        objItem.Enable = True
        objItem.IdForm = 20008
        objCad = objParams.nAlt(objItem, 999, 0)

        objItem = New cOpcionesMenu
        objItem.Name = "butTranVentPedi"
        objItem.Enable = True
        objItem.IdForm = 20002
        objCad = objParams.nAlt(objItem, 999, 0)

        objItem = New cOpcionesMenu
        objItem.Name = "butTranVentPedi2"
        objItem.Enable = True
        objItem.IdForm = 20002
        objCad = objParams.nAlt(objItem, 999, 0)

        objItem = New cOpcionesMenu
        objItem.Name = "butTranVentPedi3"
        objItem.Enable = True
        objItem.IdForm = 20002
        objCad = objParams.nAlt(objItem, 999, 0)
    End Sub

End Class
