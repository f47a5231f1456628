' Holds the main window's menu and ribbon handlers. Most handlers follow one pattern: show the
' wait cursor, build a form object, pass it with its bAcceso value to OpenChildForm, then restore
' the default cursor. w5N6 and Kt60 first call LeeParametros, which loads three per-user settings
' into cPARSucursal, cPARDeposito and nPARPtoVta. ConectaItemsAddOn walks the ribbon in MyRibbon,
' wires each item whose name starts with a given prefix to ItemAddOn_Click, and shows or hides the
' GruSTDiagnosticos group from setting 43. ItemAddOn_Click then chooses the action from the
' clicked item's name.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by ConectaItemsAddOn. It must hold the ribbon before that method runs.
    ''' </summary>
    Dim MyRibbon As Object

    ''' <summary>
    ''' One of the two handlers that refresh the stored settings before opening their form.
    ''' </summary>
    Private Sub w5N6(ByVal sender As Object, ByVal e As Object)
        ' The wait cursor stays on until OpenChildForm returns, so it covers both the settings read
        ' and the access check.
        Me.Cursor = Cursors.WaitCursor
        ' The settings are read before the form object is created, so cPARSucursal, cPARDeposito
        ' and nPARPtoVta already hold the new values when the form is built and opened.
        LeeParametros() ' Lee parámetros
        Dim d1Forma As Object = New Object()
        ' d1Forma is typed Object, so bAcceso is resolved late-bound at run time, and its value is
        ' evaluated before OpenChildForm is entered.
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same sequence as w5N6: the settings are re-read on every click, not cached from an earlier
    ''' call.
    ''' </summary>
    Private Sub Kt60(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        LeeParametros() ' Lee parámetros
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same open pattern as Kt60 but without the settings read, as are the handlers that follow,
    ''' unless noted.
    ''' </summary>
    Private Sub Jy42(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub d3G5(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub n9M2(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Zg53(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub m4RZ(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub k8GD(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub i5Q3(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shares Bi08Eq with Be7a5G, so both events open the same form and the cursor handling lives
    ''' in one place.
    ''' </summary>
    Private Sub Wm42(ByVal sender As Object, ByVal e As Object)
        Bi08Eq()

    End Sub

    ''' <summary>
    ''' Reads settings 28, 29 and 30 for MyGlobal.UserConnected through Funciones.GetParam and keeps
    ''' the V01 value of each in a form field.
    ''' </summary>
    Private Sub LeeParametros()
        Dim RsParam As Object = New Object()
        ' RsParam is reused for each call, so each field must be assigned from the record fetched
        ' just before it and not after the next fetch.
        RsParam = Funciones.GetParam(28, MyGlobal.UserConnected)
        cPARSucursal = RsParam.V01
        RsParam = Funciones.GetParam(29, MyGlobal.UserConnected)
        cPARDeposito = RsParam.V01
        RsParam = Funciones.GetParam(30, MyGlobal.UserConnected)
        nPARPtoVta = RsParam.V01
    End Sub

    Private Sub Ry9j(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub w3KZ(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Fr12(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub y4CE(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens a form chosen from entry 95, looked up through nGet on a Funciones instance.
    ''' </summary>
    Private Sub j4Y5(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor

        Dim d1OP As Object = New Object()
        Dim Gp As Object = New Funciones()
        Dim d1IM As Integer = 95
        Dim oAux1 As Object = New Object()
        Dim oAux2 As Object = New Object()
        Dim d1Forma As Object
        d1OP = Gp.nGet(d1IM)
        ' The choice depends only on the formref value of the entry returned for 95.
        If d1OP.formref = 0 Then
            d1Forma = New Object()
        ElseIf d1OP.formref = 1 Then
            d1Forma = New Object()
        End If
        OpenChildForm(d1Forma, d1Forma.bAcceso)

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub Ec80(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub m2S7Fn(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Rs41Sx(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub w1GZz6(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Na3d5S(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub f2PWx9(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub w5R6Dk(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub f0W4Eb(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Mr10Ji(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Na06Wr(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub n5QWo0(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Wires add-on ribbon items to one shared click handler. For example, with cNombre "ButST",
    ''' the items ButSTClientes, ButSTProductos and ButSTBienes would all be routed to
    ''' ItemAddOn_Click, which tells them apart by name.
    ''' </summary>
    Private Sub ConectaItemsAddOn(ByVal cNombre As String)
        Dim RsGtSt As Object = New Object()
        Dim Gp As Object = New cParametros()
        Dim bVisible As Boolean = False

        ' Setting 43 decides whether the diagnostics group is shown.
        RsGtSt = Gp.nGetParam(43)


        ' Only the exact string "1" shows the group; any other value leaves bVisible False, so the
        ' group is hidden.
        If RsGtSt.V01 = "1" Then bVisible = True

        Dim oPage As Object
        Dim oGroup As Object
        Dim oLink As Object
        Dim oItem As Object
        Const cGruSTDiagnosticos As String = "GruSTDiagnosticos"


        ' Every page, group and item link is visited, so an item linked in several groups is
        ' matched once per link.
        For Each oPage In MyRibbon.Pages
            For Each oGroup In oPage.Groups
                For Each oLink In oGroup.ItemLinks
                    oItem = oLink.Item
                    ' AddHandler does not check for an existing subscription, so an item reached
                    ' twice, by a second link or a second call with the same prefix, raises
                    ' ItemAddOn_Click twice per click. The CType is needed because oItem is
                    ' Object; an item that is not a BarItem throws InvalidCastException here.
                    If oItem.Name.StartsWith(cNombre) Then AddHandler CType(oItem, BarItem).ItemClick, AddressOf ItemAddOn_Click
                Next
                ' This check runs for each group whether or not any of its items matched, and
                ' every group with this exact name, on any page, gets the same visibility.
                If oGroup.Name = cGruSTDiagnosticos Then
                    oGroup.Visible = bVisible
                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' e.Item.Name is resolved late-bound. Each name is tested separately with exact,
    ''' case-sensitive matching, so a name that matches none of the three only toggles the cursor.
    ''' </summary>
    Private Sub ItemAddOn_Click(ByVal sender As Object, ByVal e As Object)

        Me.Cursor = Cursors.WaitCursor

        ' Clients and products open through their own helper methods, while STBienes is built and
        ' opened inline below.
        If e.Item.Name = "ButSTClientes" Then AbreSTClientes()
        If e.Item.Name = "ButSTProductos" Then AbreSTProductos()

        If e.Item.Name = "ButSTBienes" Then

            ' Unlike the other handlers, this builds a concrete STBienes instance before passing
            ' it and its bAcceso value to OpenChildForm.
            Dim d1Forma As Object = New STBienes()
            OpenChildForm(d1Forma, d1Forma.bAcceso)

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Same open pattern as the earlier handlers.
    ''' </summary>
    Private Sub t5W9Kj(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub g0HMt7(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub p3F9Dc(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub p3G6Zg(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Second entry point into Bi08Eq, alongside Wm42.
    ''' </summary>
    Private Sub Be7a5G(ByVal sender As Object, ByVal e As Object)
        Bi08Eq()
    End Sub

    ''' <summary>
    ''' Holds the cursor and form-opening steps for both Wm42 and Be7a5G, so a change here affects
    ''' both events.
    ''' </summary>
    Private Sub Bi08Eq()
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Rg3n0F(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Nj8o7W(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same open pattern: the default cursor is restored only after OpenChildForm returns.
    ''' </summary>
    Private Sub z8ZTf4(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim d1Forma As Object = New Object()
        OpenChildForm(d1Forma, d1Forma.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
End Class
