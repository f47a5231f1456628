''' <summary>Stand-ins and data of the main window: settings, company, seeding, licence, company switch, add-ons.</summary>
Public Class DatosTests
    Inherits ConBaseNueva

    <Fact>
    Public Sub ElParametroDelUsuarioPrevaleceSobreElGeneral()
        ' GetParam prefers the user's own row over the general one. Parameter 18 reads "0", then
        ' "1" once user 999 has a row, and still "0" for user 2. An id with no row gives an empty
        ' V01 instead of failing.
        Assert.Equal("0", Funciones.GetParam(18, 999).V01)
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Parametros (Id, Usuario, V01) VALUES (18, 999, '1')")
        Assert.Equal("1", Funciones.GetParam(18, 999).V01)
        Assert.Equal("0", Funciones.GetParam(18, 2).V01)
        Assert.Equal("", Funciones.GetParam(77, 999).V01)
    End Sub

    <Fact>
    Public Sub LaEmpresaGuardadaSeLeeTrasReiniciar()
        Dim oEmpresa = New cEmpresa().nGet(1)
        Assert.Equal("EMPRESA DEMO S.A.", oEmpresa.Denominacion)
        oEmpresa.Denominacion = "OTRA S.A."
        ' nMod answers "0" when it saves. Cadena is then cleared as a restart would leave it, so
        ' the name is read back from the database.
        Assert.Equal("0", New cEmpresa().nMod(oEmpresa, 999, 0))
        LANNOVIA_CONEX.Cadena = ""
        Assert.Equal("OTRA S.A.", New cEmpresa().nGet(1).Denominacion)
    End Sub

    <Fact>
    Public Sub LosDatosInicialesSeGeneranUnaSolaVez()
        Dim w = Inicia("999", "999")
        Dim cCuenta = "SELECT COUNT(*) FROM Maestros"
        Dim nMaestros = CLng(LANNOVIA_CONEX.Escalar(cCuenta))
        For Each cTipo In {"DEPOSITO CENTRAL", "ZONA GENERAL", "CAJA MAYOR", "CASA CENTRAL", "PESOS ARGENTINOS"}
            ' The start seeds one master row for each default description and sets GenData to 1. A
            ' second GenerarDatosIniciales call adds nothing to Maestros.
            Assert.Equal(1L, LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM Maestros WHERE Descripcion = @p0", cTipo))
        Next
        Assert.Equal(1L, LANNOVIA_CONEX.Escalar("SELECT GenData FROM ParamGenerales WHERE Id = 1"))
        Invoca(w, "GenerarDatosIniciales", 3)
        Assert.Equal(nMaestros, CLng(LANNOVIA_CONEX.Escalar(cCuenta)))
    End Sub

    <Fact>
    Public Sub LasCuentasPorDefectoSeCompletanSinPisarLasPuestas()
        ' CtaGAS is set before the start. The start fills the other company accounts with 20 and
        ' 50 and keeps 83.
        LANNOVIA_CONEX.Ejecuta("UPDATE Empresas SET CtaGAS = 83 WHERE Id = 1")
        Dim w = Inicia("999", "999")
        Dim oEmpresa = New cEmpresa().nGet(1)
        Assert.Equal({20, 50, 83}, {oEmpresa.CtaDEU, oEmpresa.CtaPRO, oEmpresa.CtaGAS})
        Dim dt = LANNOVIA_CONEX.Consulta("SELECT Id, CtaDebFiscal, CtaCredFiscal FROM Alicuotas ORDER BY Id")
        ' The first two rates keep CtaDebFiscal 0 and the rest get 60. The sixth rate also gets
        ' CtaCredFiscal 35.
        Assert.Equal({0L, 0L, 60L, 60L, 60L, 60L}, dt.Rows.Cast(Of DataRow).Select(Function(r) CLng(r("CtaDebFiscal"))).ToArray)
        Assert.Equal(35L, dt.Rows(5)("CtaCredFiscal"))
    End Sub

    <Fact>
    Public Sub ElServidorDeLicenciasRechazaYNoSeEscribeNada()
        Dim w = Inicia("999", "999")
        CierraMensajes()
        ' The licence service throws WebException on every request. The user gets two messages,
        ' ParamCripto key 25 stays empty, the licence stays off and the window stays open.
        Item(w, "btnPkGroup").PerformClick()
        Assert.Equal({"El Proceso no se pudo completar.", "Falló la conexión con el servidor de licencias."}, Mensajes)
        Assert.Equal("", LANNOVIA_CONEX.Escalar("SELECT glytdfq FROM ParamCripto WHERE Clave = '25'"))
        Assert.False(MyGlobal.Licencia)
        Assert.True(w.Visible)
    End Sub

    <Fact>
    Public Sub ElCambioDeEmpresaReescribeLaConfiguracionDeLaMaquina()
        Dim cDir = Environment.CurrentDirectory
        ' The config files are named by relative path, so the test works in the program folder. It
        ' deletes the per-machine file first, so only what this run writes is checked.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim cArchivo = "Datos.dll.config." & Environment.MachineName
        Try
            IO.File.Delete(cArchivo)
            Dim w = Inicia("999", "999")
            LANNOVIA_CONEX.Ejecuta("UPDATE Parametros SET V01 = '1' WHERE Id = 30 AND Usuario = 0")
            ' elige picks a row in eCnLogin, accepts, and closes any messages that follow. The
            ' ribbon button must be pressed after the handler is set, because the dialog is modal.
            Dim elige = Sub(nFila As Integer)
                            AlAbrir("eCnLogin", Sub(f)
                                                    CType(f.Controls("lstEntornos"), ListBox).SelectedIndex = nFila
                                                    Pulsa(f, "btnAceptar")
                                                    CierraMensajes()
                                                End Sub)
                            Item(w, "ToolBarButton2").PerformClick()
                        End Sub
            ' Without the shared settings file the switch shows its error after its message.
            IO.File.Move("Datos.dll.config", "Datos.dll.config.bak")
            ' The switch to row 0 runs without the shared config and ends in two messages. The
            ' file is put back before the second try.
            elige(0)
            IO.File.Move("Datos.dll.config.bak", "Datos.dll.config")
            Assert.Equal(2, Mensajes.Count)
            Mensajes.Clear()
            elige(1)
            Assert.Equal({"Cambia CUIT a EMPRESA DOS S.R.L."}, Mensajes)
            ' Row 1 switches to the second company. Its base1 UltraNET2 makes ServidorSQL.Abrir
            ' create UltraNET2.db beside the program, which the Finally block removes.
            Assert.Contains("value="".|sa||UltraNET2|UltraNET2""", IO.File.ReadAllText(cArchivo))
            Assert.Equal(".|sa||UltraNET2|UltraNET2", LANNOVIA_CONEX.Cadena)
        Finally
            ' The shared config is restored even when an assert fails. The per-machine file and
            ' the second database are removed so no later test inherits them.
            If IO.File.Exists("Datos.dll.config.bak") Then IO.File.Move("Datos.dll.config.bak", "Datos.dll.config")
            IO.File.Delete(cArchivo)
            IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UltraNET2.db"))
            Environment.CurrentDirectory = cDir
        End Try
    End Sub

    <Fact>
    Public Sub ElReinicioSigueEnLaEmpresaCambiada()
        Dim cDir = Environment.CurrentDirectory
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Try
            Dim w = Inicia("999", "999")
            ' After the switch the window is disposed and Cadena cleared. The next start must read
            ' the per-machine file and connect to UltraNET2 again.
            Invoca(w, "AplicaCambioEmpresa", New With {.Base1 = "UltraNET2", .Base2 = "UltraNET2"})
            w.Dispose()
            LANNOVIA_CONEX.Cadena = ""
            Inicia("999", "999")
            Assert.Equal(".|sa||UltraNET2|UltraNET2", LANNOVIA_CONEX.Cadena)
        Finally
            IO.File.Delete("Datos.dll.config." & Environment.MachineName)
            IO.File.Delete("UltraNET2.db")
            Environment.CurrentDirectory = cDir
        End Try
    End Sub

    <Fact>
    Public Sub LaPaginaDelServicioTecnicoSigueAlAddOnYAlParametro43()
        Dim w = Inicia("999", "999")
        ' The five ribbon pages come in this order. Index 3 is pagServTecnico, whose diagnostics
        ' group shows while parameter 43 keeps its seed value.
        Dim paginas = CType(Campo(w, "MyRibbon").Pages, IEnumerable).Cast(Of Object).Select(Function(p) p.Name).ToArray
        Assert.Equal({"pagAcce", "pagConf", "pagProc", "pagServTecnico", "pagSali"}, paginas)
        Dim grupo = CType(Campo(w, "MyRibbon").Pages(3).Groups, IEnumerable).Cast(Of Object).Single(Function(g) g.Name = "GruSTDiagnosticos")
        Assert.True(grupo.Visible)
        LANNOVIA_CONEX.Ejecuta("UPDATE Parametros SET V01 = '0' WHERE Id = 43")
        ' With parameter 43 at 0, reconnecting the "ButST" items hides the group.
        Invoca(w, "ConectaItemsAddOn", "ButST")
        Assert.False(grupo.Visible)
        ' A hand cursor set before the click must be back to the default after ButSTClientes opens
        ' its screen.
        w.Cursor = Cursors.Hand
        Item(w, "ButSTClientes").PerformClick()
        Assert.Equal(Cursors.Default, w.Cursor)
    End Sub

    <Fact>
    Public Sub TrasGuardarLaConexionTerminaYElSiguienteInicioPideElIngreso()
        Dim cXml = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "d3E5Yc.xml")
        Dim cOriginal = IO.File.ReadAllText(cXml)
        Try
            ' With no cadena element, LeeXML returns "" and the start opens frmConexion. Pressing
            ' butGuardar writes the settings and ends that start.
            IO.File.WriteAllText(cXml, "<configuracion/>")
            AlAbrir("frmConexion", Sub(f) Pulsa(f, "butGuardar"))
            ' The first start ends after Guardar, so the login answer of Inicia waits for the second.
            Dim w = Inicia("999", "999")
            Assert.True(w.IsDisposed)
            Assert.Equal(0, MyGlobal.UserConnected)
            ' The saved base1 is UltraNET, the same file NuevaBase resets, so the second window
            ' opens the seeded database.
            Assert.Equal(".\SQLExpress|sa||UltraNET|UltraNET", UFunc.UFunciones.LeeXML("cadena"))
            w = New MainWindows
            w.Show()
            Assert.Equal(999, MyGlobal.UserConnected)
            Assert.True(w.Visible)
        Finally
            ' The original XML is written back even if an assert fails, since every later start
            ' reads it.
            IO.File.WriteAllText(cXml, cOriginal)
        End Try
    End Sub

    <Fact>
    Public Sub LosRecursosYFechasDeArchivo()
        ' Errors from a method called through reflection arrive wrapped, so the
        ' FileNotFoundException from LeeStr is checked as the inner exception.
        Dim ex = Assert.Throws(Of Reflection.TargetInvocationException)(Sub() Invoca(New MainWindows, "LeeStr", "falta.txt"))
        Assert.IsType(Of IO.FileNotFoundException)(ex.InnerException)
        Dim cArchivo = IO.Path.GetTempFileName()
        IO.File.SetLastWriteTime(cArchivo, #2024-05-06 07:08:09#)
        ' ObtieneFechaModificacion gives back exactly the last write time just set on the
        ' temporary file.
        Assert.Equal(#2024-05-06 07:08:09#, Invoca(New MainWindows, "ObtieneFechaModificacion", cArchivo))
        IO.File.Delete(cArchivo)
    End Sub
End Class
