' Applies the connected user's ribbon permissions and opens child forms from ribbon handlers.
' nSetAccesoXususRibbonRib first refreshes the menu options' form numbers, then reads the user's
' permission rows. It hides each denied item, then every group with no shown item and every page
' with no shown group, and last settles the two sales menus. Each RestrictionBoundLC handler shows
' a wait cursor around its OpenChildForm call. InitializeComponent builds the ribbon before adding
' it and the status bar to the MDI window and wiring Load and KeyDown.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' User 999 skips all three passes, so its ribbon stays as designed; user 0 gets the first two
    ''' passes but not the third.
    ''' </summary>
    Private Sub nSetAccesoXususRibbonRib()

        Dim oPrincipal = New cAccesosRibbon

        ' Must run before the permissions are read: it copies each forms-list screen number into
        ' OpcionesMenu.IdForm, which nObtieneRibAccesxUsuario returns as IdForm and the 20007 and
        ' 20008 lookups below match on.
        oPrincipal.nAsignaNroFormularioRibbon()

        Dim lAccesos As New List(Of Object)

        If MyGlobal.UserConnected <> 999 Then
            lAccesos = oPrincipal.nObtieneRibAccesxUsuario(MyGlobal.UserConnected)
            For Each pagina In MyRibbon.Pages
                For Each sub_grupo In pagina.Groups
                    For Each item In sub_grupo.ItemLinks
                        With item.Item
                            ' Only items still shown are checked. Any row with the item's name and
                            ' Permiso 0 hides it, even beside a row with Permiso 1. An item with
                            ' no row stays shown.
                            If .Visibility = DevExpress.XtraBars.BarItemVisibility.Always Then
                                Dim itemName As String = .Name
                                For Each p In lAccesos
                                    If p.cName = itemName And p.Permiso = 0 Then
                                        .Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                                        Exit For
                                    End If
                                Next
                            End If
                        End With

                    Next
                Next
            Next
        End If

        If MyGlobal.UserConnected <> 999 Then
            For Each pagina In MyRibbon.Pages
                Dim itempage As Boolean = False
                For Each sub_grupo In pagina.Groups
                    Dim grupo As Boolean = False
                    For Each item In sub_grupo.ItemLinks
                        With item.Item
                            ' Runs before the visibility check below, so butSalir is shown again
                            ' even after a Permiso 0 row hid it in the first pass.
                            If .Name = "butSalir" Then
                                butSalir.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
                            End If
                            If .Visibility = DevExpress.XtraBars.BarItemVisibility.Always Then
                                grupo = True
                            End If
                        End With
                    Next
                    ' A group counts only items shown now. A page is hidden only when none of its
                    ' groups is visible. For example, groups A with every item hidden and B with
                    ' one shown item leave A hidden and the page shown.
                    If grupo = False Then
                        sub_grupo.Visible = False
                    End If
                    ' Reads the group's own Visible, so a group hidden at design time also counts
                    ' as hidden.
                    If sub_grupo.Visible = True Then
                        itempage = True
                    End If

                Next
                If itempage = False Then
                    pagina.Visible = False
                End If
            Next

        End If

        If MyGlobal.UserConnected <> 999 And MyGlobal.UserConnected <> 0 Then

            Dim bEncontro As Boolean = False
            Dim jRetorno As Object
            ' Unlike the first pass, a missing row counts as denied here: FirstOrDefault gives
            ' Nothing and the button is hidden.
            jRetorno = lAccesos.Where(Function(p) p.IdForm = 20007).FirstOrDefault
            If jRetorno IsNot Nothing AndAlso jRetorno.Permiso = 1 Then
                bEncontro = True
            Else
                butTranVentAPos.Visibility = BarItemVisibility.Never
            End If

            jRetorno = lAccesos.Where(Function(p) p.IdForm = 20008).FirstOrDefault
            If jRetorno IsNot Nothing AndAlso jRetorno.Permiso = 1 Then
                bEncontro = True
            Else
                butTranVentANeg.Visibility = BarItemVisibility.Never
            End If

            ' butMenuTranVent is hidden only when neither the 20007 nor the 20008 row has Permiso
            ' 1.
            If bEncontro = False Then
                butMenuTranVent.Visibility = BarItemVisibility.Never
            End If

            ' Reset so the order menu depends only on the three order items below.
            bEncontro = False
            jRetorno = lAccesos.Where(Function(p) p.cName = "butTranVentPedi").FirstOrDefault
            If jRetorno IsNot Nothing AndAlso jRetorno.Permiso = 1 Then
                bEncontro = True
            Else
                butTranVentPedi.Visibility = BarItemVisibility.Never
            End If

            ' butTranVentPedi2 and butTranVentPedi3 only keep butMenuTranPEDI shown; this pass
            ' never hides them, so only the first pass can.
            jRetorno = lAccesos.Where(Function(p) p.cName = "butTranVentPedi2").FirstOrDefault
            If jRetorno IsNot Nothing AndAlso jRetorno.Permiso = 1 Then
                bEncontro = True
            End If

            jRetorno = lAccesos.Where(Function(p) p.cName = "butTranVentPedi3").FirstOrDefault
            If jRetorno IsNot Nothing AndAlso jRetorno.Permiso = 1 Then
                bEncontro = True
            End If
            If bEncontro = False Then
                butMenuTranPEDI.Visibility = BarItemVisibility.Never
            End If

        End If

    End Sub
    Private Sub RestrictionBoundLC11(sender As Object, e As Object)

        ' The wait cursor covers the OpenChildForm call and is set back to Default once it returns.
        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Same pattern as RestrictionBoundLC11, but it also reads e.Item.Caption late-bound, so the
    ''' event arguments must carry an Item with a Caption.
    ''' </summary>
    Private Sub RestrictionBoundLC12(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor

        Dim sElemento As String = e.Item.Caption

        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub
    Private Sub RestrictionBoundLC1(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor

        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub
    Private Sub RestrictionBoundLC2(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub RestrictionBoundLC3(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object

        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub RestrictionBoundLC4(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub RestrictionBoundLC6(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor

        Dim oForm As New Object

        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub
    Private Sub RestrictionBoundLC7(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor

        Dim oForm As New Object

        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub
    Private Sub RestrictionBoundLC8(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor

        Dim oForm As New Object

        OpenChildForm(oForm, oForm.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub
    Private Sub RestrictionBoundLC9(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Like the other handlers, the wait cursor goes back to Default only after OpenChildForm
    ''' returns.
    ''' </summary>
    Private Sub RestrictionBoundLC10(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub RestrictionBoundLC5(sender As Object, e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim oForm As New Object
        OpenChildForm(oForm, oForm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        CreaRibbon()
        '
        'MainWindows
        '
        Me.ClientSize = New System.Drawing.Size(996, 715)
        Me.Name = "MainWindows"
        Me.IsMdiContainer = True
        Me.Controls.Add(MyStatusBar)
        Me.Controls.Add(MyRibbon)
        AddHandler Me.Load, AddressOf MainForm_Load
        AddHandler Me.KeyDown, AddressOf MainForm_KeyDown
        Me.ResumeLayout(False)

    End Sub

End Class
