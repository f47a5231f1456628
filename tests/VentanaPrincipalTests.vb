Imports DevExpress.XtraBars

''' <summary>Start of the main window, its ribbon by user and edition, and the screens it opens.</summary>
Public Class VentanaPrincipalTests
    Inherits ConBaseNueva

    <Fact>
    Public Sub LaClaveIncorrectaRechazaYLaCorrectaAbreConLicenciaVencida()
        Dim bRechazo As Boolean
        ' The handler tries a wrong password first; the dialog must stay visible with nobody
        ' connected. The right password then logs 999 in.
        AlAbrir("frmLogin", Sub(f)
                                f.Controls("txtUsuario").Text = "999"
                                f.Controls("txtClave").Text = "mala"
                                Pulsa(f, "butAceptar")
                                bRechazo = f.Visible AndAlso MyGlobal.UserConnected = 0
                                f.Controls("txtClave").Text = "999"
                                Pulsa(f, "butAceptar")
                            End Sub)
        ' The window is built directly because the login handler is custom. Without a licence the
        ' title carries the VENCIDA warning, and the caption shows the seed company.
        Dim w As New MainWindows
        w.Show()
        Assert.True(bRechazo)
        Assert.Equal(999, MyGlobal.UserConnected)
        Assert.False(MyGlobal.Licencia)
        Assert.Equal("UltraNET - Sistema Central de Administración. - Producto con Licencia VENCIDA !!!", w.Text)
        Assert.Equal("EMPRESA DEMO S.A.", Campo(w, "lblMainEmpresa").Caption)
    End Sub

    <Fact>
    Public Sub SinIngresoLaVentanaSeCierra()
        ' Inicia's handler presses butCancelar when the dialog stays open. The window then closes
        ' or hides, nobody is connected and no Periodos row is made.
        Dim w = Inicia("2", "mala")
        Assert.True(w.IsDisposed OrElse Not w.Visible)
        Assert.Equal(0, MyGlobal.UserConnected)
        Assert.Equal(0L, LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM Periodos"))
    End Sub

    <Fact>
    Public Sub ElUsuarioNoVeLoQueSusAccesosNieganYEl999LoVeTodo()
        ' With its OpcionesMenu row removed, butTranVentAPos is hidden from user 2. User 2's
        ' access also hides general settings and orders but keeps sales, while user 999 sees all
        ' of them.
        LANNOVIA_CONEX.Ejecuta("DELETE FROM OpcionesMenu WHERE Name = 'butTranVentAPos'")
        Dim w = Inicia("2", "venta")
        Assert.Equal(BarItemVisibility.Never, Item(w, "butConfGeneSucu").Visibility)
        Assert.Equal(BarItemVisibility.Never, Item(w, "butTranVentAPos").Visibility)
        Assert.False(Campo(w, "ribConfGene").Visible)
        Assert.Equal(BarItemVisibility.Never, Item(w, "butMenuTranPEDI").Visibility)
        Assert.Equal(BarItemVisibility.Always, Item(w, "butMenuTranVent").Visibility)
        Assert.True(Campo(w, "ribConfVent").Visible)
        w.Dispose()
        w = Inicia("999", "999")
        Assert.Equal(BarItemVisibility.Always, Item(w, "butConfGeneSucu").Visibility)
        Assert.Equal(BarItemVisibility.Always, Item(w, "butMenuTranPEDI").Visibility)
        Assert.True(Campo(w, "ribConfGene").Visible)
    End Sub

    <Fact>
    Public Sub LaEdicionExpressDejaSoloConfiguracion()
        Dim w = Inicia("999", "999")
        ' The title marks the Express edition, only the configuration page stays, and butParaPara
        ' is linked into ribConfGene.
        Invoca(w, "AplicaEdicion", 1)
        Assert.Contains("(Express)", w.Text)
        Assert.False(Campo(w, "pagAcce").Visible)
        Assert.False(Campo(w, "pagProc").Visible)
        Assert.True(Campo(w, "pagConf").Visible)
        Assert.Contains(Item(w, "butParaPara"), CType(Campo(w, "ribConfGene").ItemLinks, IEnumerable).Cast(Of Object).Select(Function(l) l.Item))
    End Sub

    <Fact>
    Public Sub DosItemsAbrenDosPantallasYElPrimeroVuelveSinCopia()
        Dim w = Inicia("999", "999")
        Item(w, "butCondVenta").PerformClick()
        Item(w, "MenuLempre").PerformClick()
        Assert.Equal({"med03151", "lempre"}, w.MdiChildren.Select(Function(f) f.GetType.Name).ToArray)
        w.MdiChildren(1).Activate()
        ' With lempre active, a second click on butCondVenta brings back the open med03151 instead
        ' of a copy. Once parameter 18 is 1, the same click opens a third child.
        Item(w, "butCondVenta").PerformClick()
        Assert.Equal(2, w.MdiChildren.Length)
        Assert.Equal("med03151", w.ActiveMdiChild.GetType.Name)
        LANNOVIA_CONEX.Ejecuta("UPDATE Parametros SET V01 = '1' WHERE Id = 18")
        Item(w, "butCondVenta").PerformClick()
        Assert.Equal(3, w.MdiChildren.Length)
    End Sub

    <Fact>
    Public Sub LaEntradaDeLaListaDeFormulariosEligeLaPantalla()
        Dim w = Inicia("999", "999")
        Item(w, "MenuSeleccion").PerformClick()
        ' Setting formref on Formularios row 3 makes the same item open frmSeleccionEmpresa beside
        ' the frmSeleccion it opened first.
        LANNOVIA_CONEX.Ejecuta("UPDATE Formularios SET formref = 1 WHERE Id = 3")
        Item(w, "MenuSeleccion").PerformClick()
        Assert.Equal({"frmSeleccion", "frmSeleccionEmpresa"}, w.MdiChildren.Select(Function(f) f.GetType.Name).ToArray)
    End Sub

    <Fact>
    Public Sub SinAccesoAlFormularioNoSeAbreNada()
        Dim w = Inicia("2", "venta")
        ' User 2 has no access to the MenuLtpag form or to the Alt+F11 screen, so no child opens.
        Item(w, "MenuLtpag").PerformClick()
        Invoca(w, "MainForm_KeyDown", w, New KeyEventArgs(Keys.F11 Or Keys.Alt))
        Assert.Empty(w.MdiChildren)
    End Sub

    <Fact>
    Public Sub ElPedidoSeRechazaSalvoConParametro21EnCero()
        Dim w = Inicia("999", "999")
        ' Parameter 21 at 1 blocks the order item with a message and opens nothing. At 0,
        ' butTranVentPedi2 opens fatPedido.
        LANNOVIA_CONEX.Ejecuta("UPDATE Parametros SET V01 = '1' WHERE Id = 21")
        CierraMensajes()
        Item(w, "butTranVentPedi").PerformClick()
        Assert.Equal({"No se permite generar PEDIDOS en circuito de facturacion sin entrega de mercaderias."}, Mensajes)
        Assert.Empty(w.MdiChildren)
        LANNOVIA_CONEX.Ejecuta("UPDATE Parametros SET V01 = '0' WHERE Id = 21")
        Item(w, "butTranVentPedi2").PerformClick()
        Assert.Equal("fatPedido", w.MdiChildren.Single.GetType.Name)
    End Sub

    <Fact>
    Public Sub LosParametrosDeSucursalDepositoYPuntoDeVentaSeLeenAntesDeLaPantalla()
        Dim w = Inicia("999", "999")
        ' The user's rows for parameters 28, 29 and 30 end up in the window's fields once
        ' butMedAuto is clicked. 30 is held as the integer 7, and one screen opens.
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Parametros (Id, Usuario, V01) VALUES (28, 999, 'S2'), (29, 999, 'D3'), (30, 999, '7')")
        Item(w, "butMedAuto").PerformClick()
        Assert.Equal("S2", Campo(w, "cPARSucursal"))
        Assert.Equal("D3", Campo(w, "cPARDeposito"))
        Assert.Equal(7, Campo(w, "nPARPtoVta"))
        Assert.Single(w.MdiChildren)
    End Sub

    <Fact>
    Public Sub LosAtajosDeTecladoRegistranAbrenYMuestran()
        Dim w = Inicia("999", "999")
        CierraMensajes()
        ' Alt+F12 registers the forms, reports "Formularios OK" and leaves one Formularios row for
        ' pollys. Alt+F11 and Ctrl+Alt+0 then open estmeg and pollys in that order.
        Invoca(w, "MainForm_KeyDown", w, New KeyEventArgs(Keys.F12 Or Keys.Alt))
        Assert.Equal({"Formularios OK"}, Mensajes)
        Assert.Equal(1L, LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM Formularios WHERE Clase = 'pollys'"))
        Invoca(w, "MainForm_KeyDown", w, New KeyEventArgs(Keys.F11 Or Keys.Alt))
        Invoca(w, "MainForm_KeyDown", w, New KeyEventArgs(Keys.D0 Or Keys.Alt Or Keys.Control))
        Assert.Equal({"estmeg", "pollys"}, w.MdiChildren.Select(Function(f) f.GetType.Name).ToArray)
        Dim bCursores As Boolean
        ' Ctrl+F5 shows Cursores modally, so the handler is set first and closes it.
        AlAbrir("Cursores", Sub(f)
                                bCursores = True
                                f.Close()
                            End Sub)
        Invoca(w, "MainForm_KeyDown", w, New KeyEventArgs(Keys.F5 Or Keys.Control))
        Assert.True(bCursores)
    End Sub

    <Fact>
    Public Sub LosItemsDelServicioTecnicoAbrenSusPantallas()
        Dim w = Inicia("999", "999")
        ' Each service item opens its own screen, and the children stay in click order.
        For Each cItem In {"ButSTClientes", "ButSTProductos", "ButSTBienes"}
            Item(w, cItem).PerformClick()
        Next
        Assert.Equal({"STClientes", "STProductos", "STBienes"}, w.MdiChildren.Select(Function(f) f.GetType.Name).ToArray)
    End Sub

    <Fact>
    Public Sub SalirCierraLaVentana()
        Dim w = Inicia("999", "999")
        ' butSalir closes or hides the main window.
        Item(w, "butSalir").PerformClick()
        Assert.True(w.IsDisposed OrElse Not w.Visible)
    End Sub
End Class
