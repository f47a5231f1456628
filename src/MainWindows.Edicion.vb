Partial Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step is skipped while bFinaliza is True, so the title is left alone and the ribbon is
    ''' not shown or enabled by this call.
    ''' </summary>
    Public Sub AplicaEdicion(edicion As Integer)
        If bFinaliza = False Then

            ' The title and version caption are reset from fixed text on each call, so the edition
            ' and licence suffixes added later do not pile up when the method runs again.
            Me.Text = "UltraNET - Sistema Central de Administración."
            lblMainVersion.Caption = "v3.3"

            ' Only edition 1 gets the reduced Express layout. Edition 2 and any other value take
            ' the full layout below, and only 2 adds a title suffix.
            If edicion = 1 Then
                Me.Text = Me.Text & " (Express)"
                lblMainVersion.Caption = lblMainVersion.Caption + " (Express)"
                pagAcce.Visible = False

                ' This group is retitled because, in Express, it also holds the buttons of the
                ' configuration groups hidden just below.
                ribConfGene.Text = "..."
                ribConfFina.Visible = False
                ribConfVent.Visible = False
                ribConfComp.Visible = False
                ribConfInve.Visible = False

                ' These two buttons are hidden outright instead of being moved into the general
                ' group.
                butConfGeneSucu.Visibility = BarItemVisibility.Never
                butConfTesoCaja.Visibility = BarItemVisibility.Never

                ' The hidden groups take their buttons out of view, so links to those same buttons
                ' are added to the visible general group to keep them reachable.
                ribConfGene.ItemLinks.Add(butConfVentLoca)
                ribConfGene.ItemLinks.Add(butConfInveRubr)
                ribConfGene.ItemLinks.Add(butConfInveSubr)
                ribConfGene.ItemLinks.Add(butConfInveCate)
                ribConfGene.ItemLinks.Add(butConfInveUMed)
                ribConfGene.ItemLinks.Add(butConfInveCoAj)
                ribConfGene.ItemLinks.Add(butConfTesoCoAj)
                ribConfGene.ItemLinks.Add(butConfGeneFEWS)
                ribConfGene.ItemLinks.Add(butParaPara)

                ribMaesVent.Text = "..."
                ribMaesFina.Visible = False
                ribMaesInve.Visible = False

                ' This completes the Express rule that every configuration group except the
                ' general one is hidden.
                ribConfTeso.Visible = False

                butMaesVentCond.Visibility = BarItemVisibility.Never
                butMaesInveMoPR.Visibility = BarItemVisibility.Never

                ' Supplier, product, warehouse and other master buttons from the hidden master
                ' groups are collected into the sales master group.
                ribMaesVent.ItemLinks.Add(butMaesCompProv)
                ribMaesVent.ItemLinks.Add(butMaesInveProd)
                ribMaesVent.ItemLinks.Add(butMaesInveDepo)
                ribMaesVent.ItemLinks.Add(butMaesInveBarr)
                ribMaesVent.ItemLinks.Add(butMaesInveImPR)

                ribMaesVent.ItemLinks.Add(butImpClientes)

                ' The caption is set in code, so in Express the designer's caption for this button
                ' is replaced.
                butImpClientes.Caption = "Importacion Clientes"

                ribTranVent.Text = "..."
                ribTranFina.Visible = False
                ribTranComp.Visible = False
                ribTranInve.Visible = False
                ribTranTeso.Visible = False

                butTranVentPedi.Visibility = BarItemVisibility.Never

                ' Inventory and treasury transaction buttons are moved into the sales transaction
                ' group, which is the only transaction group left visible.
                ribTranVent.ItemLinks.Add(butTranInveAjuI)
                ribTranVent.ItemLinks.Add(butTranInveAjuE)
                ribTranVent.ItemLinks.Add(butTranInveTran)
                ribTranVent.ItemLinks.Add(butTranTesoReci)
                ribTranVent.ItemLinks.Add(butTranTesoDepo)
                ribTranVent.ItemLinks.Add(butTranTesoAjuP)
                ribTranVent.ItemLinks.Add(butTranTesoAjuN)

                ribConsVent.Text = "..."
                ribConsFina.Visible = False
                ribConsComp.Visible = False
                ribConsInve.Visible = False
                ribConsTeso.Visible = False

                ribConsVent.ItemLinks.Add(butConsInveStoc)
                ribConsVent.ItemLinks.Add(butConsTesoSCli)
                ribConsVent.ItemLinks.Add(butConsTesoPCaj)
                ribConsVent.ItemLinks.Add(butConsTesoDisp)

                ' With pagAcce hidden earlier, Express hides three whole ribbon pages.
                pagProc.Visible = False

                pagSali.Visible = False

            Else
                If edicion = 2 Then
                    Me.Text = Me.Text & " (Clase0)"
                End If

                ' Each of these buttons is removed from both its Conf and Maes group and then
                ' added back to the Maes group only. It therefore ends up under the master groups
                ' and not under configuration, wherever the designer placed it.
                ribConfVent.ItemLinks.Remove(butConfVentLoca)
                ribConfVent.ItemLinks.Remove(butVentZona)
                ribConfVent.ItemLinks.Remove(butConfVentVend)
                ribConfVent.ItemLinks.Remove(butConfVentCana)
                ribConfVent.ItemLinks.Remove(butConfVentLine)
                ribConfVent.ItemLinks.Remove(butMaesVentCCT1)
                ribConfVent.ItemLinks.Remove(butMaesVentCCT2)
                ribConfVent.ItemLinks.Remove(butMaesVentCCT3)

                ribConfInve.ItemLinks.Remove(butConfInveRubr)
                ribConfInve.ItemLinks.Remove(butConfInveSubr)

                ribConfInve.ItemLinks.Remove(butConfInveSCa1)
                ribConfInve.ItemLinks.Remove(butConfInveSCa2)
                ribConfInve.ItemLinks.Remove(butConfInveSCa3)
                ribConfInve.ItemLinks.Remove(butConfInveSCa4)
                ribConfInve.ItemLinks.Remove(butConfInveSCa5)
                ribConfInve.ItemLinks.Remove(butConfInveSCa6)

                ribMaesVent.ItemLinks.Remove(butConfVentLoca)
                ribMaesVent.ItemLinks.Remove(butVentZona)
                ribMaesVent.ItemLinks.Remove(butConfVentVend)
                ribMaesVent.ItemLinks.Remove(butConfVentCana)
                ribMaesVent.ItemLinks.Remove(butConfVentLine)
                ribMaesVent.ItemLinks.Remove(butMaesVentCCT1)
                ribMaesVent.ItemLinks.Remove(butMaesVentCCT2)
                ribMaesVent.ItemLinks.Remove(butMaesVentCCT3)

                ribMaesInve.ItemLinks.Remove(butConfInveRubr)
                ribMaesInve.ItemLinks.Remove(butConfInveSubr)

                ribMaesInve.ItemLinks.Remove(butConfInveSCa1)
                ribMaesInve.ItemLinks.Remove(butConfInveSCa2)
                ribMaesInve.ItemLinks.Remove(butConfInveSCa3)
                ribMaesInve.ItemLinks.Remove(butConfInveSCa4)
                ribMaesInve.ItemLinks.Remove(butConfInveSCa5)
                ribMaesInve.ItemLinks.Remove(butConfInveSCa6)

                ribMaesVent.ItemLinks.Add(butConfVentLoca)
                ribMaesVent.ItemLinks.Add(butVentZona)
                ribMaesVent.ItemLinks.Add(butConfVentVend)
                ribMaesVent.ItemLinks.Add(butConfVentCana)
                ribMaesVent.ItemLinks.Add(butConfVentLine)
                ribMaesVent.ItemLinks.Add(butMaesVentCCT1)
                ribMaesVent.ItemLinks.Add(butMaesVentCCT2)
                ribMaesVent.ItemLinks.Add(butMaesVentCCT3)

                ribMaesInve.ItemLinks.Add(butConfInveRubr)
                ribMaesInve.ItemLinks.Add(butConfInveSubr)

                ribMaesInve.ItemLinks.Add(butConfInveSCa1)
                ribMaesInve.ItemLinks.Add(butConfInveSCa2)
                ribMaesInve.ItemLinks.Add(butConfInveSCa3)
                ribMaesInve.ItemLinks.Add(butConfInveSCa4)
                ribMaesInve.ItemLinks.Add(butConfInveSCa5)
                ribMaesInve.ItemLinks.Add(butConfInveSCa6)
            End If

            ' This runs for every edition after the ribbon layout is set, and it receives the same
            ' edition value.
            GenerarDatosIniciales(edicion)

            ' The licence warning is appended after any edition suffix. For example, edition 1
            ' with an expired licence ends the title with "(Express) - Producto con Licencia
            ' VENCIDA !!!".
            If MyGlobal.Licencia = False Then
                Me.Text = Me.Text & " - Producto con Licencia VENCIDA !!!"
            End If

            ' The ribbon is shown and enabled only after all links and visibilities are settled,
            ' so the user never sees the intermediate layout.
            MyRibbon.Visible = True
            MyRibbon.Enabled = True
            ' F10 no longer activates the ribbon menu, which leaves the key free for the forms.
            MyRibbon.Manager.UseF10KeyForMenu = False

        End If

    End Sub


End Class
