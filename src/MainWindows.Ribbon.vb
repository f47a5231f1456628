Imports DevExpress.XtraBars.Ribbon

''' <summary>
''' Designer part of the main window: the ribbon with its pages, groups and items, and the status
''' labels. Every item whose handler opens a screen or does its own work is wired here.
''' </summary>
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These four groups are kept in fields only so CreaRibbon can pass them to NuevoBoton.
    ''' </summary>
    Private ribAcce, ribProcVent, ribProcGene, ribSali As RibbonPageGroup
    ''' <summary>
    ''' The status bar must be assigned before any NuevaEtiqueta call, because each label is added
    ''' straight to its ItemLinks.
    ''' </summary>
    Private MyStatusBar As RibbonStatusBar

    ''' <summary>
    ''' InitializeComponent runs CreaRibbon before it adds MyStatusBar and MyRibbon to Controls. So
    ''' once the constructor returns, every page, group, button and label below exists and is on the
    ''' form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Inside the function, the function name is the return variable. Each page is appended to
    ''' MyRibbon.Pages, so pages appear in call order. MyRibbon must already be assigned, or the Add
    ''' call throws.
    ''' </summary>
    Private Function NuevaPagina(ByVal nombre As String, ByVal texto As String) As RibbonPage
        NuevaPagina = New RibbonPage With {.Name = nombre, .Text = texto}
        MyRibbon.Pages.Add(NuevaPagina)
    End Function

    ''' <summary>
    ''' Groups are appended to the given page in call order. A group given no buttons stays empty,
    ''' which matters to the permission pass that hides groups with no shown item.
    ''' </summary>
    Private Function NuevoGrupo(ByVal pagina As RibbonPage, ByVal nombre As String, ByVal texto As String) As RibbonPageGroup
        NuevoGrupo = New RibbonPageGroup With {.Name = nombre, .Text = texto}
        pagina.Groups.Add(NuevoGrupo)
    End Function

    ''' <summary>
    ''' The click handler is attached only when accion is passed. Buttons created without it get no
    ''' click behaviour from this method. Each call adds exactly one link to the group, and that
    ''' link is what the ribbon walks in RegistrarOpcionesMenu and the permission pass iterate.
    ''' </summary>
    Private Function NuevoBoton(ByVal grupo As RibbonPageGroup, ByVal nombre As String, ByVal texto As String, Optional ByVal accion As ItemClickEventHandler = Nothing) As BarButtonItem
        NuevoBoton = New BarButtonItem With {.Name = nombre, .Caption = texto}
        If accion IsNot Nothing Then AddHandler NuevoBoton.ItemClick, accion
        grupo.ItemLinks.Add(NuevoBoton)
    End Function

    ''' <summary>
    ''' Only the name is set, so the label starts with no caption. Labels appear in the status bar
    ''' in the order this is called.
    ''' </summary>
    Private Function NuevaEtiqueta(ByVal nombre As String) As BarStaticItem
        NuevaEtiqueta = New BarStaticItem With {.Name = nombre}
        MyStatusBar.ItemLinks.Add(NuevaEtiqueta)
    End Function

    ''' <summary>
    ''' The order is fixed: ribbon and status bar first, then pages, groups, buttons and labels,
    ''' since each helper adds to an object created earlier. Each Name string is what permission
    ''' entries are matched against by cName and what RegistrarOpcionesMenu sends, so renaming an
    ''' item changes which permission entry applies to it.
    ''' </summary>
    Private Sub CreaRibbon()
        MyRibbon = New RibbonControl With {.Name = "MyRibbon"}
        MyStatusBar = New RibbonStatusBar With {.Name = "MyStatusBar"}
        ' Four pages are created. Configuración receives every group from ribConfGene through
        ' ribConsTeso, and Procesos and Salir each get one or two groups further down.
        pagAcce = NuevaPagina("pagAcce", "Accesos")
        pagConf = NuevaPagina("pagConf", "Configuración")
        pagProc = NuevaPagina("pagProc", "Procesos")
        pagSali = NuevaPagina("pagSali", "Salir")

        ' These three buttons and the configuration buttons below are created with no handler.
        ribAcce = NuevoGrupo(pagAcce, "ribAcce", "Accesos")
        ' This caption also appears in ribConsTeso, but the names differ, so permissions control
        ' the two buttons separately.
        butAcceConsSCli = NuevoBoton(ribAcce, "butAcceConsSCli", "Saldos Clientes")
        butAcceMaesPrES = NuevoBoton(ribAcce, "butAcceMaesPrES", "Precios")
        butAcceMaesPrOUT = NuevoBoton(ribAcce, "butAcceMaesPrOUT", "Precios Salida")

        ribConfGene = NuevoGrupo(pagConf, "ribConfGene", "General")
        butConfGeneSucu = NuevoBoton(ribConfGene, "butConfGeneSucu", "Sucursales")
        butParaPara = NuevoBoton(ribConfGene, "butParaPara", "Parámetros")
        butConfGeneFEWS = NuevoBoton(ribConfGene, "butConfGeneFEWS", "Factura Electrónica")
        ribConfVent = NuevoGrupo(pagConf, "ribConfVent", "Ventas")
        butConfVentLoca = NuevoBoton(ribConfVent, "butConfVentLoca", "Localidades")
        butVentZona = NuevoBoton(ribConfVent, "butVentZona", "Zonas")
        butConfVentVend = NuevoBoton(ribConfVent, "butConfVentVend", "Vendedores")
        butConfVentCana = NuevoBoton(ribConfVent, "butConfVentCana", "Canales")
        butConfVentLine = NuevoBoton(ribConfVent, "butConfVentLine", "Líneas")
        butMaesVentCCT1 = NuevoBoton(ribConfVent, "butMaesVentCCT1", "Clasificación 1")
        butMaesVentCCT2 = NuevoBoton(ribConfVent, "butMaesVentCCT2", "Clasificación 2")
        butMaesVentCCT3 = NuevoBoton(ribConfVent, "butMaesVentCCT3", "Clasificación 3")
        ' ribConfFina and ribConfComp get no buttons. For any user other than 999, the permission
        ' pass finds no shown item in them, so grupo stays False and the group is hidden. User 999
        ' skips that pass and sees them empty.
        ribConfFina = NuevoGrupo(pagConf, "ribConfFina", "Finanzas")
        ribConfComp = NuevoGrupo(pagConf, "ribConfComp", "Compras")
        ribConfInve = NuevoGrupo(pagConf, "ribConfInve", "Inventario")
        butConfInveRubr = NuevoBoton(ribConfInve, "butConfInveRubr", "Rubros")
        butConfInveSubr = NuevoBoton(ribConfInve, "butConfInveSubr", "Subrubros")
        butConfInveCate = NuevoBoton(ribConfInve, "butConfInveCate", "Categorías")
        butConfInveUMed = NuevoBoton(ribConfInve, "butConfInveUMed", "Unidades de Medida")
        butConfInveCoAj = NuevoBoton(ribConfInve, "butConfInveCoAj", "Conceptos de Ajuste")
        ' This caption repeats in ribTranInve under a different name, so each button is matched to
        ' its own permission entry.
        butConfInveTrf1 = NuevoBoton(ribConfInve, "butConfInveTrf1", "Transferencias")
        butConfInveSCa1 = NuevoBoton(ribConfInve, "butConfInveSCa1", "Subcategoría 1")
        butConfInveSCa2 = NuevoBoton(ribConfInve, "butConfInveSCa2", "Subcategoría 2")
        butConfInveSCa3 = NuevoBoton(ribConfInve, "butConfInveSCa3", "Subcategoría 3")
        butConfInveSCa4 = NuevoBoton(ribConfInve, "butConfInveSCa4", "Subcategoría 4")
        butConfInveSCa5 = NuevoBoton(ribConfInve, "butConfInveSCa5", "Subcategoría 5")
        butConfInveSCa6 = NuevoBoton(ribConfInve, "butConfInveSCa6", "Subcategoría 6")
        ribConfTeso = NuevoGrupo(pagConf, "ribConfTeso", "Tesorería")
        butConfTesoCaja = NuevoBoton(ribConfTeso, "butConfTesoCaja", "Cajas")
        butConfTesoCoAj = NuevoBoton(ribConfTeso, "butConfTesoCoAj", "Conceptos de Ajuste")

        ribMaesVent = NuevoGrupo(pagConf, "ribMaesVent", "Maestros Ventas")
        butMaesVentCond = NuevoBoton(ribMaesVent, "butMaesVentCond", "Condiciones de Venta")
        butImpClientes = NuevoBoton(ribMaesVent, "butImpClientes", "Clientes")
        ribMaesFina = NuevoGrupo(pagConf, "ribMaesFina", "Maestros Finanzas")
        butMaesCompProv = NuevoBoton(ribMaesFina, "butMaesCompProv", "Proveedores")
        butMaesFinaPCon = NuevoBoton(ribMaesFina, "butMaesFinaPCon", "Plan de Cuentas")
        butMaesFinaPFis = NuevoBoton(ribMaesFina, "butMaesFinaPFis", "Períodos Fiscales")
        ribMaesInve = NuevoGrupo(pagConf, "ribMaesInve", "Maestros Inventario")
        butMaesInveProd = NuevoBoton(ribMaesInve, "butMaesInveProd", "Productos")
        butMaesInveDepo = NuevoBoton(ribMaesInve, "butMaesInveDepo", "Depósitos")
        butMaesInveBarr = NuevoBoton(ribMaesInve, "butMaesInveBarr", "Códigos de Barra")
        butMaesInveImPR = NuevoBoton(ribMaesInve, "butMaesInveImPR", "Importación Precios")
        butMaesInveMoPR = NuevoBoton(ribMaesInve, "butMaesInveMoPR", "Modificación Precios")
        butMaesInvePrES = NuevoBoton(ribMaesInve, "butMaesInvePrES", "Precios Especiales")
        butMaesInvePrOUT = NuevoBoton(ribMaesInve, "butMaesInvePrOUT", "Precios Salida")

        ' butMenuTranVent and butMenuTranPEDI are plain buttons in the same group as the items
        ' they summarize. The permission pass hides butMenuTranVent unless the entry for IdForm
        ' 20007 or 20008 has Permiso 1.
        ribTranVent = NuevoGrupo(pagConf, "ribTranVent", "Transacciones Ventas")
        butMenuTranVent = NuevoBoton(ribTranVent, "butMenuTranVent", "Ventas")
        ' These two are kept in fields because the permission pass sets their Visibility directly.
        ' It hides each one unless its IdForm entry (20007 and 20008, assigned in
        ' RegistrarOpcionesMenu) has Permiso exactly 1.
        butTranVentAPos = NuevoBoton(ribTranVent, "butTranVentAPos", "Ajuste Positivo")
        butTranVentANeg = NuevoBoton(ribTranVent, "butTranVentANeg", "Ajuste Negativo")
        butMenuTranPEDI = NuevoBoton(ribTranVent, "butMenuTranPEDI", "Pedidos")
        ' All three order buttons use the same handler. Only butTranVentPedi itself is hidden by
        ' the permission pass. Pedi2 and Pedi3 only decide whether butMenuTranPEDI stays visible,
        ' which needs at least one of the three to have Permiso 1.
        butTranVentPedi = NuevoBoton(ribTranVent, "butTranVentPedi", "Pedido", AddressOf butTranVentPedi_Click)
        butTranVentPedi2 = NuevoBoton(ribTranVent, "butTranVentPedi2", "Pedido Tipo 1", AddressOf butTranVentPedi_Click)
        butTranVentPedi3 = NuevoBoton(ribTranVent, "butTranVentPedi3", "Pedido Tipo 2", AddressOf butTranVentPedi_Click)
        ' No handler is attached to this or the next button.
        butTranVentPrep = NuevoBoton(ribTranVent, "butTranVentPrep", "Presupuestos")
        butTranVentNCr1 = NuevoBoton(ribTranVent, "butTranVentNCr1", "Notas de Crédito")
        ribTranFina = NuevoGrupo(pagConf, "ribTranFina", "Transacciones Finanzas")
        butTranFinaAsie = NuevoBoton(ribTranFina, "butTranFinaAsie", "Asientos")
        butTranFinaAsEr = NuevoBoton(ribTranFina, "butTranFinaAsEr", "Asientos con Error")
        ribTranComp = NuevoGrupo(pagConf, "ribTranComp", "Transacciones Compras")
        butTranCompFGas = NuevoBoton(ribTranComp, "butTranCompFGas", "Facturas de Gastos")
        ribTranInve = NuevoGrupo(pagConf, "ribTranInve", "Transacciones Inventario")
        butTranInveAjuI = NuevoBoton(ribTranInve, "butTranInveAjuI", "Ajuste Ingreso")
        butTranInveAjuE = NuevoBoton(ribTranInve, "butTranInveAjuE", "Ajuste Egreso")
        butTranInveTran = NuevoBoton(ribTranInve, "butTranInveTran", "Transferencias")
        ribTranTeso = NuevoGrupo(pagConf, "ribTranTeso", "Transacciones Tesorería")
        butTranTesoReci = NuevoBoton(ribTranTeso, "butTranTesoReci", "Recibos")
        butTranTesoDepo = NuevoBoton(ribTranTeso, "butTranTesoDepo", "Depósitos")
        butTranTesoAjuP = NuevoBoton(ribTranTeso, "butTranTesoAjuP", "Ajuste Positivo")
        butTranTesoAjuN = NuevoBoton(ribTranTeso, "butTranTesoAjuN", "Ajuste Negativo")
        butTranTesoAj2N = NuevoBoton(ribTranTeso, "butTranTesoAj2N", "Ajuste Negativo 2")

        ' ribConsFina and ribConsComp below are also left empty, and the permission pass hides
        ' them for users other than 999, just as it hides the empty configuration groups.
        ribConsVent = NuevoGrupo(pagConf, "ribConsVent", "Consultas Ventas")
        butConsMercPend = NuevoBoton(ribConsVent, "butConsMercPend", "Mercadería Pendiente")
        butConsMercPFac = NuevoBoton(ribConsVent, "butConsMercPFac", "Pendiente de Facturar")
        butConsMercRFac = NuevoBoton(ribConsVent, "butConsMercRFac", "Remitos Facturados")
        ribConsFina = NuevoGrupo(pagConf, "ribConsFina", "Consultas Finanzas")
        ribConsComp = NuevoGrupo(pagConf, "ribConsComp", "Consultas Compras")
        ribConsInve = NuevoGrupo(pagConf, "ribConsInve", "Consultas Inventario")
        butConsInveStoc = NuevoBoton(ribConsInve, "butConsInveStoc", "Stock")
        ribConsTeso = NuevoGrupo(pagConf, "ribConsTeso", "Consultas Tesorería")
        butConsTesoSCli = NuevoBoton(ribConsTeso, "butConsTesoSCli", "Saldos Clientes")
        butConsTesoPCaj = NuevoBoton(ribConsTeso, "butConsTesoPCaj", "Parte de Caja")
        butConsTesoDisp = NuevoBoton(ribConsTeso, "butConsTesoDisp", "Disponibilidades")

        ' From here on, the return value of NuevoBoton is discarded, so these buttons are
        ' reachable only through ribProcVent.ItemLinks. Code that needs one of them must find it
        ' there by Name.
        ribProcVent = NuevoGrupo(pagProc, "ribProcVent", "Ventas")
        NuevoBoton(ribProcVent, "butVacunas", "Vacunas", AddressOf butVacunas_Click)
        NuevoBoton(ribProcVent, "butVenta", "Venta", AddressOf butVenta_Click)
        NuevoBoton(ribProcVent, "butVentacv", "Venta CV", AddressOf butVentacv_Click)
        NuevoBoton(ribProcVent, "butColoc", "Colocación", AddressOf butColoc_Click)
        NuevoBoton(ribProcVent, "butColocPrecio", "Colocación Precio", AddressOf butColocPrecio_Click)
        NuevoBoton(ribProcVent, "butPrecioPreferencial", "Precio Preferencial", AddressOf butPrecioPreferencial_Click)
        NuevoBoton(ribProcVent, "butNOtaCre", "Nota de Crédito", AddressOf butNOtaCre_Click)
        NuevoBoton(ribProcVent, "butPedido", "Pedido", AddressOf butPedido_Click)
        NuevoBoton(ribProcVent, "butSuspension", "Suspensión", AddressOf butSuspension_Click)
        NuevoBoton(ribProcVent, "butModifica", "Modificación", AddressOf butModifica_Click)
        NuevoBoton(ribProcVent, "butAnulacion", "Anulación", AddressOf butAnulacion_Click)
        NuevoBoton(ribProcVent, "butCondVenta", "Condiciones de Venta", AddressOf butCondVenta_Click)
        NuevoBoton(ribProcVent, "butConsulta", "Consulta", AddressOf butConsulta_Click)
        NuevoBoton(ribProcVent, "butListEspCarne", "Especies", AddressOf butListEspCarne_Click)
        NuevoBoton(ribProcVent, "butTranVenta", "Transacción Venta", AddressOf butTranVenta_Click)
        NuevoBoton(ribProcVent, "butTransCarne", "Transacción Carne", AddressOf butTransCarne_Click)
        NuevoBoton(ribProcVent, "butMedAuto", "Autorizaciones", AddressOf butMedAuto_Click)
        NuevoBoton(ribProcVent, "butMedAutoCobros", "Autorización Cobros", AddressOf butMedAutoCobros_Click)
        NuevoBoton(ribProcVent, "butPrecConstancia", "Constancia de Precios", AddressOf butPrecConstancia_Click)
        NuevoBoton(ribProcVent, "butPNC", "PNC", AddressOf butPNC_Click)

        ribProcGene = NuevoGrupo(pagProc, "ribProcGene", "General")
        ' Item names in this group are used exactly as written as permission keys, so changing one
        ' breaks its match with stored entries.
        NuevoBoton(ribProcGene, "MenuQV49G8T2", "Consulta General", AddressOf MenuQV49G8T2_Click)
        NuevoBoton(ribProcGene, "MenuXSL9", "Listados", AddressOf MenuXSL9_Click)
        NuevoBoton(ribProcGene, "MenuBAMBIT", "Ámbitos", AddressOf MenuBAMBIT_Click)
        NuevoBoton(ribProcGene, "MenuTAux4", "Tabla Auxiliar 4", AddressOf MenuTAux4_Click)
        NuevoBoton(ribProcGene, "MenuTAux5", "Tabla Auxiliar 5", AddressOf MenuTAux5_Click)
        NuevoBoton(ribProcGene, "MenuTAux6", "Tabla Auxiliar 6", AddressOf MenuTAux6_Click)
        NuevoBoton(ribProcGene, "MenuTAux7", "Tabla Auxiliar 7", AddressOf MenuTAux7_Click)
        NuevoBoton(ribProcGene, "MenuTAux8", "Tabla Auxiliar 8", AddressOf MenuTAux8_Click)
        NuevoBoton(ribProcGene, "MenuBaux9", "Tabla Auxiliar 9", AddressOf MenuBaux9_Click)
        NuevoBoton(ribProcGene, "MenuLtpag", "Tipos de Pago", AddressOf MenuLtpag_Click)
        NuevoBoton(ribProcGene, "MenuLempre", "Empresas", AddressOf MenuLempre_Click)
        NuevoBoton(ribProcGene, "MenuPgate", "Pasarelas", AddressOf MenuPgate_Click)
        NuevoBoton(ribProcGene, "MenuLtagen2", "Agenda 2", AddressOf MenuLtagen2_Click)
        NuevoBoton(ribProcGene, "MenuLtagen3", "Agenda 3", AddressOf MenuLtagen3_Click)
        NuevoBoton(ribProcGene, "MenuTagen4", "Agenda 4", AddressOf MenuTagen4_Click)
        NuevoBoton(ribProcGene, "MenuLtagen5", "Agenda 5", AddressOf MenuLtagen5_Click)
        NuevoBoton(ribProcGene, "MenuLtagen6", "Agenda 6", AddressOf MenuLtagen6_Click)
        NuevoBoton(ribProcGene, "MenuLtagen7", "Agenda 7", AddressOf MenuLtagen7_Click)
        NuevoBoton(ribProcGene, "MenuSeleccion", "Selección", AddressOf MenuSeleccion_Click)
        NuevoBoton(ribProcGene, "btnUsOp", "Usuarios Operadores", AddressOf btnUsOp_Click)
        NuevoBoton(ribProcGene, "MenuPruef", "Pruebas", AddressOf MenuPruef_Click)
        NuevoBoton(ribProcGene, "MenuHisusACCTRA", "Historial de Accesos", AddressOf MenuHisusACCTRA_Click)
        NuevoBoton(ribProcGene, "MenuTalonario", "Talonarios", AddressOf MenuTalonario_Click)
        NuevoBoton(ribProcGene, "MenuTagen1", "Agenda 1", AddressOf MenuTagen1_Click)
        NuevoBoton(ribProcGene, "btnCole", "Colegios", AddressOf btnCole_Click)
        NuevoBoton(ribProcGene, "MenuAutGestores", "Gestores", AddressOf MenuAutGestores_Click)
        NuevoBoton(ribProcGene, "MenuAmhAG", "Agentes", AddressOf MenuAmhAG_Click)
        NuevoBoton(ribProcGene, "cmbStandGest", "Gestión Estándar", AddressOf cmbStandGest_Click)
        NuevoBoton(ribProcGene, "MenuBolasGrupo", "Grupos", AddressOf MenuBolasGrupo_Click)
        NuevoBoton(ribProcGene, "MenuPFGEN3", "Generación", AddressOf MenuPFGEN3_Click)
        NuevoBoton(ribProcGene, "MenuPclass7", "Clases", AddressOf MenuPclass7_Click)
        NuevoBoton(ribProcGene, "MenuPysclassdiciones3", "Condiciones", AddressOf MenuPysclassdiciones3_Click)
        NuevoBoton(ribProcGene, "MenuPysclass", "Clasificaciones", AddressOf MenuPysclass_Click)
        NuevoBoton(ribProcGene, "BConsultaPR1", "Estados", AddressOf BConsultaPR1_Click)
        NuevoBoton(ribProcGene, "MenuNavega", "Navegación", AddressOf MenuNavega_Click)
        NuevoBoton(ribProcGene, "MenuLemprnavega", "Navegación Empresas", AddressOf MenuLemprnavega_Click)
        NuevoBoton(ribProcGene, "mtiaiComp", "Comprobantes", AddressOf mtiaiComp_Click)

        ' The Salir page holds a single group, so if the permission pass hides all three buttons,
        ' the group and then the page are hidden too.
        ribSali = NuevoGrupo(pagSali, "ribSali", "Salir")
        NuevoBoton(ribSali, "ToolBarButton2", "Cambiar Empresa", AddressOf ToolBarButton2_Click)
        NuevoBoton(ribSali, "btnPkGroup", "Renovar Licencia", AddressOf btnPkGroup_Click)
        ' Only this exit button is kept in a field, because the permission pass sets
        ' butSalir.Visibility back to Always directly whenever it meets an item named butSalir.
        butSalir = NuevoBoton(ribSali, "butSalir", "Salir", AddressOf BT_UPD_Click)

        ' The five labels are created last, after MyStatusBar exists, and appear in this order.
        ' Their captions are set elsewhere, because NuevaEtiqueta sets only the name.
        lblMainVersion = NuevaEtiqueta("lblMainVersion")
        lblMainEmpresa = NuevaEtiqueta("lblMainEmpresa")
        lblMainUsuario = NuevaEtiqueta("lblMainUsuario")
        lblMainFecha = NuevaEtiqueta("lblMainFecha")
        lblResolution = NuevaEtiqueta("lblResolution")
    End Sub
End Class
