' Holds the click handlers of the main window's sales menu. Each handler builds a screen and
' passes it, together with its bAcceso value, to OpenChildForm, with the cursor set to wait and
' then back to default. Some handlers call LeeParametros before building the screen. Others look
' up an entry by a fixed number through nGet and branch on its formref value.
' butTranVentPedi_Click also reads parameter 21 for the connected user and opens the order screen
' only when its V01 is "0".
Imports lannovia.d3EfSAL
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes this main window instead of opening a child screen, and it is the only handler here
    ''' that leaves the cursor alone.
    ''' </summary>
    Private Sub BT_UPD_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()

    End Sub
    Private Sub butVacunas_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each handler shows the wait cursor before the screen's constructor runs and restores it
        ' after OpenChildForm returns. A constructor that does slow setup then shows a busy cursor.
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0421
        ' bAcceso is read from the instance after its constructor has finished, so whatever the
        ' constructor sets is what OpenChildForm receives.
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butVenta_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' Same sequence as butVacunas_Click; in the typed handlers below only the screen class
        ' changes.
        Dim frm As New fat0518
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butVentacv_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0417
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butVentaControlNew_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Delegates to OpenVentaControl, so the button has no cursor handling of its own; the
        ' helper sets and restores it.
        OpenVentaControl()
    End Sub
    Private Sub OpenVentaControl()
        Cursor = Cursors.WaitCursor
        Dim formData As New Object
        Dim formList As New Object
        Dim formId As Integer = 1
        Dim frm As Object
        ' Looks up entry 1 through nGet, and the returned object's formref chooses the branch: 0
        ' takes the first, 1 the second.
        formData = formList.nGet(formId)
        If formData.formref = 0 Then
            frm = New Object
        ElseIf formData.formref = 1 Then
            frm = New Object
        End If
        ' frm is typed Object here, so bAcceso is resolved at run time, and CBool turns the result
        ' into the Boolean that OpenChildForm takes.
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub butColoc_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fac1201
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butColocPrecio_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New Prs06191
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butPrecioPreferencial_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New Prs06111
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butNOtaCre_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0716
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butPedido_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New pvt1418
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butSuspension_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0410
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butModifica_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0719
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butAnulacion_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0924
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butCondVenta_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New med03151
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butConsulta_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New med7920c
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butVentaCarne_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim formData As New Object
        Dim formList As New Object
        Dim formId As Integer = 16
        Dim frm As Object
        ' Same lookup pattern as OpenVentaControl but with entry 16, and unlike entries 22 and 28
        ' it runs without LeeParametros first.
        formData = formList.nGet(formId)
        If formData.formref = 0 Then
            frm = New Object
        ElseIf formData.formref = 1 Then
            frm = New Object
        End If
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub butListEspCarne_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' Typed screen, so bAcceso is checked at compile time and needs no CBool.
        Dim frm As New x5GA
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butTranVenta_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0721
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butTransCarne_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New fat0721_C
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butMedAuto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' LeeParametros runs before the screen is constructed. Keep this order wherever the call appears.
        LeeParametros()
        Dim frm As New LibComUsers
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Same order as butMedAuto_Click: LeeParametros first, then construction, then OpenChildForm.
    ''' </summary>
    Private Sub butMedAutoCobros_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New cfm01131
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' e is typed Object because this handler reads e.Item.Name late-bound, and one handler serves
    ''' several menu items told apart by that name.
    ''' </summary>
    Private Sub butTranVentPedi_Click(ByVal sender As Object, ByVal e As Object)
        Cursor = Cursors.WaitCursor

        ' The item name is captured before LeeParametros and the parameter lookup, and it is used
        ' only in the Select Case below.
        Dim itemName As String = e.Item.Name

        LeeParametros()


        Dim param As New Object
        ' Parameter 21 is fetched for MyGlobal.UserConnected after LeeParametros has run, so it
        ' follows the freshly read parameters.
        param = Funciones.GetParam(21, MyGlobal.UserConnected)
        ' V01 is compared as the string "0", and any other value sends control to the Else branch,
        ' where no screen is built.
        If param.V01 = "0" Then
            Dim tipoPedido As Short
            ' Maps the item name to a order type: "butTranVentPedi2" gives 1, "butTranVentPedi3"
            ' gives 2, and any other name, such as "butTranVentPedi", gives 0.
            Select Case itemName
                Case "butTranVentPedi2"
                    tipoPedido = 1
                Case "butTranVentPedi3"
                    tipoPedido = 2
                Case Else
                    tipoPedido = 0
            End Select
            Dim frm As New fatPedido
            OpenChildForm(frm, frm.bAcceso)
        Else
            ' The refusal is a modal error box, and control then falls through to the cursor
            ' restore, so the wait cursor is cleared on both branches.
            MessageBox.Show("No se permite generar PEDIDOS en circuito de facturacion sin entrega de mercaderias.", "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If


        Cursor = Cursors.Default
    End Sub
    Private Sub butPrecConstancia_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        ' LeeParametros runs before this constructor, as in the other handlers that call it.
        Dim frm As New ComPrecosProd7
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub butFarmaLotes_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        ' Same nGet and formref pattern as OpenVentaControl, here for entry 22.
        Dim formData As New Object
        Dim formList As New Object
        Dim formId As Integer = 22
        Dim frm As Object
        formData = formList.nGet(formId)
        ' Entry 22 is looked up after LeeParametros has already run, so the screen choice follows it.
        If formData.formref = 0 Then
            frm = New Object
        ElseIf formData.formref = 1 Then
            frm = New Object
        End If
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Untyped variant of the common sequence: frm is Object, so bAcceso is resolved late and
    ''' converted with CBool before OpenChildForm.
    ''' </summary>
    Private Sub MenuItem26_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' MenuItem27, MenuItem28 and MenuItem30 skip LeeParametros, while MenuItem26 and MenuItem31 to
    ''' MenuItem38 call it before construction.
    ''' </summary>
    Private Sub MenuItem27_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem28_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub butPNC_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' Typed screen opened without LeeParametros, like the typed handlers near the top of the
        ' file.
        Dim frm As New vxYO
        OpenChildForm(frm, frm.bAcceso)
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem30_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem31_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' Reads parameters before building the screen, matching the order kept in
        ' butMedAuto_Click.
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem32_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem33_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        ' Same lookup pattern again, for entry 28, after LeeParametros has run.
        Dim formData As New Object
        Dim formList As New Object
        Dim formId As Integer = 28
        Dim frm As Object
        formData = formList.nGet(formId)
        ' formref 0 and 1 are the only values tested, so the branch depends entirely on what nGet
        ' returns for entry 28.
        If formData.formref = 0 Then
            frm = New Object
        ElseIf formData.formref = 1 Then
            frm = New Object
        End If
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem34_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        ' MenuItem34 to MenuItem38 repeat the MenuItem31 sequence unchanged: parameters,
        ' construction, late-bound bAcceso, then the cursor restore.
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem35_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem36_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    Private Sub MenuItem37_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Last handler of the menu, and it follows the same sequence as MenuItem31.
    ''' </summary>
    Private Sub MenuItem38_Click(ByVal sender As Object, ByVal e As EventArgs)
        Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New Object
        OpenChildForm(frm, CBool(frm.bAcceso))
        Cursor = Cursors.Default
    End Sub
End Class
