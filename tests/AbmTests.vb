''' <summary>The data-entry base form: fields from layout rows, list, modify, validation, licence, views.</summary>
Public Class AbmTests
    Inherits ConBaseNueva

    ''' <summary>
    ''' The base class constructor runs before this initializer, so the database is already fresh
    ''' when Inicia logs user 999 in and opens the main window.
    ''' </summary>
    Private ReadOnly w As MainWindows = Inicia("999", "999")

    ''' <summary>
    ''' The ribbon item opens the sales-terms screen, and the last MDI child is taken to be the
    ''' screen just opened.
    ''' </summary>
    Private Function Abre() As frmABM
        Item(w, "butCondVenta").PerformClick()
        Return w.MdiChildren.Last
    End Function

    <Fact>
    Public Sub LaPantallaListaLosRegistrosYArmaSusCamposPorPagina()
        Dim f = Abre()
        Assert.Equal("Condiciones de Venta", f.Text)
        ' The footer repeats the row count. The field pages are checked by the parent of each
        ' control that BuscaControl finds, so a field placed on the wrong page fails here.
        Assert.Equal(3, Campo(f, "GridView1").RowCount)
        Assert.Equal("Filas: 3", Campo(f, "GridView1").FooterLabel.Text)
        Assert.Same(Campo(f, "xPage2"), f.BuscaControl("Descripcion").Parent)
        Assert.Same(Campo(f, "xPage3"), f.BuscaControl("Observaciones").Parent)
        Assert.Equal(50, f.BuscaControl("Descripcion").Properties.MaxLength)
        ' Only the list page shows at first; the field pages stay hidden until a record is opened.
        Assert.True(Campo(f, "xPage1").PageVisible)
        Assert.False(Campo(f, "xPage2").PageVisible)
    End Sub

    <Fact>
    Public Sub ModificarMuestraElRegistroElegidoConLaClaveBloqueada()
        Dim f = Abre()
        ' Row handle 1 is the second seed row. Editing it loads its values into the fields, marks
        ' the title as modifying, and sets the key field Codigo read-only.
        Campo(f, "GridView1").FocusedRowHandle = 1
        CType(Campo(f, "butEditar"), Button).PerformClick()
        Assert.Equal("CUENTA CORRIENTE 30 DIAS", f.BuscaControl("Descripcion").EditValue)
        Assert.True(f.BuscaControl("Codigo").Properties.ReadOnly)
        Assert.Equal("Factura a 30 días", f.BuscaControl("Observaciones").EditValue)
        Assert.Equal("Condiciones de Venta - MODIFICANDO REGISTRO", Campo(f, "lblTitulo").Text)
    End Sub

    <Fact>
    Public Sub UnCampoObligatorioVacioNoValida()
        Dim f = Abre()
        Campo(f, "GridView1").FocusedRowHandle = 0
        ' ModificarRegistro is called directly rather than through butEditar. Row 0 fills every
        ' required field, so validation passes before the blank is put in.
        f.ModificarRegistro(f, EventArgs.Empty)
        Assert.True(f.ValidaDatos())
        ' Three spaces count as empty. ValidaDatos only returns False, and the reason is left in
        ' the private field sMensajeERROR.
        f.BuscaControl("Descripcion").EditValue = "   "
        Assert.False(f.ValidaDatos())
        Assert.Equal("Falta Ingresar Datos Obligatorios!.", Campo(f, "sMensajeERROR"))
    End Sub

    <Fact>
    Public Sub ConLicenciaVencidaNoSeAgregaBorraNiAcepta()
        ' MyGlobal.Licencia stays False after login, so adding, deleting and accepting start
        ' disabled while editing stays enabled.
        Dim f = Abre()
        Assert.False(CType(Campo(f, "butAgregar"), Control).Enabled)
        Assert.False(CType(Campo(f, "butBorrar"), Control).Enabled)
        Assert.False(CType(Campo(f, "butAceptar"), Control).Enabled)
        Assert.True(CType(Campo(f, "butEditar"), Control).Enabled)
        ' Insert through the shortcut handler would start a new record. Without a licence the
        ' field page never opens.
        f.ShortCutsAbm_General(f, New KeyEventArgs(Keys.Insert))
        Assert.False(Campo(f, "xPage2").PageVisible)
    End Sub

    <Fact>
    Public Sub ConLicenciaVencidaLaPagina3NoGuardaLaModificacion()
        Dim f = Abre()
        Campo(f, "GridView1").FocusedRowHandle = 1
        CType(Campo(f, "butEditar"), Button).PerformClick()
        ' The edit moves to page 3 through butSiguiente2. Both butAceptar3 and F2 then try to
        ' accept, and neither writes the new text to CondVenta.
        CType(f.BuscaControl("butSiguiente2"), Button).PerformClick()
        f.BuscaControl("Observaciones").EditValue = "Cambiada"
        CType(Campo(f, "butAceptar3"), Button).PerformClick()
        f.Formulario_KeyDown(f, New KeyEventArgs(Keys.F2))
        Assert.Equal(0L, LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM CondVenta WHERE Observaciones = 'Cambiada'"))
        Assert.False(CType(Campo(f, "butAceptar3"), Control).Enabled)
    End Sub

    <Fact>
    Public Sub NoSeCierraConUnaFichaAbierta()
        Dim f = Abre()
        Campo(f, "GridView1").FocusedRowHandle = 0
        f.ModificarRegistro(f, EventArgs.Empty)
        Dim cMensaje As String = ""
        ' The handler must be set before Close: the message box opens modally inside Close, and
        ' only the timer can press butContinuar.
        AlAbrir("frmMensaje", Sub(m)
                                  cMensaje = m.Text
                                  Pulsa(m, "butContinuar")
                              End Sub)
        f.Close()
        Assert.Equal("Atención", cMensaje)
        Assert.False(f.IsDisposed)
        f.CancelarRegistro(f, EventArgs.Empty)
        Assert.True(Campo(f, "xPage1").PageVisible)
    End Sub

    <Fact>
    Public Sub LaVistaGuardadaVuelveAlAbrirDeNuevo()
        Dim f = Abre()
        Campo(f, "GridView1").Columns("Dias").Visible = False
        ' CierraMensajes notes the confirmation box so its text can be checked in Mensajes.
        CierraMensajes()
        Dim guardar As New ToolStripMenuItem("Guardar Vista") With {.Name = "btnGuardarVista"}
        Invoca(f, "OpcionMenu_Click", guardar, New ToolStripItemClickedEventArgs(guardar))
        Assert.Equal({"Vista Guardada."}, Mensajes)
        f.Close()
        ' A new screen reads the saved layout again, so Dias comes back hidden while the other
        ' columns keep their visibility.
        f = Abre()
        Assert.False(Campo(f, "GridView1").Columns("Dias").Visible)
        Assert.True(Campo(f, "GridView1").Columns("Descripcion").Visible)
        ' Resetting asks first. butSi confirms it, and the hidden column shows again.
        AlAbrir("frmMensaje", Sub(m) Pulsa(m, "butSi"))
        Dim resetear As New ToolStripMenuItem("Resetear Vista") With {.Name = "btnResetearVista"}
        Invoca(f, "OpcionMenu_Click", resetear, New ToolStripItemClickedEventArgs(resetear))
        Assert.True(Campo(f, "GridView1").Columns("Dias").Visible)
    End Sub

    <Fact>
    Public Sub LosCombosSeLlenanDesdeLaBase()
        Dim f = Abre()
        Dim combo As New DevExpress.XtraEditors.LookUpEdit With {.Name = "ptovta"}
        ' LlenarCombo goes by the control name. For "ptovta" it gets one row more than PtosVenta
        ' has and uses PtoVta as value member. Under another name the same DataTable is left in
        ' place.
        Invoca(f, "LlenarCombo", combo, EventArgs.Empty, "", "", "", "", "", "")
        Dim dt As DataTable = combo.Properties.DataSource
        Assert.Equal(CLng(LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM PtosVenta")) + 1, dt.Rows.Count)
        Assert.Equal("PtoVta", combo.Properties.ValueMember)
        combo.Name = "otro"
        Invoca(f, "LlenarCombo", combo, EventArgs.Empty, "", "", "", "", "", "")
        Assert.Same(dt, combo.Properties.DataSource)
    End Sub

    <Fact>
    Public Sub CtrlAlt0ConLaListaEnFocoAbrePollysSinTocarLaLista()
        Dim f = Abre()
        Campo(f, "GridView1").FocusedRowHandle = 1
        ' The key as Mono hands it to the list with focus (modifiers in WParam): the main window sees it first.
        For i = 1 To 2
            Dim g As DataGridView = Campo(w.ActiveMdiChild, "GridView1").HostGrid
            ' WM_KEYDOWN is sent straight to the hosted grid's WndProc. Each round reads the
            ' active child again, so the second one reaches the pollys grid and must still leave
            ' pollys active.
            Invoca(g, "WndProc", Message.Create(g.Handle, &H100, New IntPtr(Keys.D0 Or Keys.Control Or Keys.Alt), IntPtr.Zero))
            Assert.Equal("pollys", w.ActiveMdiChild.GetType.Name)
        Next
        ' The list behind is untouched: row 1 still holds Codigo 2.
        Assert.Equal(2L, Campo(f, "GridView1").GetDataRow(1)("Codigo"))
    End Sub

    <Fact>
    Public Sub CancelarVuelveALaListaVisibleConSusFilas()
        Dim f = Abre()
        Campo(f, "GridView1").FocusedRowHandle = 1
        CType(Campo(f, "butEditar"), Button).PerformClick()
        ' Cancel goes back to the list with the edit button and grid visible and all three seed
        ' rows still there.
        CType(Campo(f, "butCancelar"), Button).PerformClick()
        Assert.True(CType(Campo(f, "butEditar"), Control).Visible)
        Assert.True(Campo(f, "GridView1").HostGrid.Visible)
        Assert.Equal(3, Campo(f, "GridView1").RowCount)
    End Sub

    <Fact>
    Public Sub CtrlF12AjustaLasColumnasASuTexto()
        Dim f = Abre()
        ' Ctrl+F12 sizes the columns to their text. Descripcion must grow past the width of its
        ' longest seed value and past Dias.
        f.ShortCutsAbm_General(f, New KeyEventArgs(Keys.F12 Or Keys.Control))
        Dim g As DataGridView = Campo(f, "GridView1").HostGrid
        Assert.True(g.Columns("Descripcion").Width > TextRenderer.MeasureText("CUENTA CORRIENTE 30 DIAS", g.Font).Width)
        Assert.True(g.Columns("Descripcion").Width > g.Columns("Dias").Width)
    End Sub
End Class
