' Seeds a new installation with its starting data, after opening import dialogs for postal codes
' and the chart of accounts when their spreadsheets are found in the working directory. The
' GenData flag on general parameter record 1 controls the rest of the run. Once the flag is True,
' a later call only opens those dialogs and writes nothing else. When it is False, the method
' either sets the flag and stops, because nCountSinParam reports existing rows, or closes the form
' if the account list is empty. Otherwise it writes company settings, tax rate activation, master
' records, accounts, products, payment methods, parameters and users, then sets the flag. Each
' seed block checks for its code before inserting and runs in its own Try, so an exception in one
' block does not stop the next; modoInstalacion 2 adds extra settings and a second user.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the value 2 of modoInstalacion is ever tested. It sets company Cliente to "1" and the
    ''' admin skin to "1", updates parameters 20 and 27, and creates user 1. Any other value skips
    ''' all of these.
    ''' </summary>
    Private Sub GenerarDatosIniciales(ByVal modoInstalacion As Integer)
        ' resultado receives the status string of each save and is overwritten by the next one.
        ' Only the admin and user 1 steps near the end read it, and they treat "0" as success
        ' before running the following step.
        Dim resultado As String = "0"
        ' cantidad is reused for every existence count, and each block overwrites it before
        ' testing it against zero.
        Dim cantidad As Integer = 0
        ' PASO 1 /////////////////////////////////////////////////////////////////////////////
        Dim archivo As String = ""
        'Import PLAN COD POSTAL
        archivo = ".\Plantilla CodPostal.xlsx"
        If System.IO.File.Exists(archivo) Then
            ' The form is held as Object, so ShowDialog is bound late, at run time. The dialog is
            ' modal, so whatever it imports is written before step 2 runs.
            Dim frmCodPostal As Object = New d3E5Yc.frmImportaCodPostal
            frmCodPostal.ShowDialog()
        End If
        'Import PLAN DE CUENTAS
        archivo = ".\Planilla Migracion PLANCUENTAS.xlsx"
        If System.IO.File.Exists(archivo) Then
            ' This import must finish before nfListaCuentas reads the account list below. If the
            ' chart of accounts is still empty at that point, the seeding branch warns the user
            ' and closes the window instead of seeding.
            Dim frmPlanCuentas As Object = New d3E5Yc.frmImportaPlanCuentas
            frmPlanCuentas.ShowDialog()
        End If
        ' PASO 2 /////////////////////////////////////////////////////////////////////////////
        'Actualizo Parametros Generales
        Dim paramGeneral As Object
        Dim paramGeneralCtl As Object = New d3E5Yc.cMaestros

        ' The object fetched here is saved back later, either in the branch for existing data or
        ' after all seeding. So paramGeneral and paramGeneralCtl must stay alive for the whole
        ' method.
        paramGeneral = paramGeneralCtl.nGet(1)
        ' When GenData is already True nothing below runs. This keeps a restart from inserting the
        ' seeds again.
        If Not paramGeneral.GenData Then
            Dim maestrosCtl As Object = New d3E5Yc.cMaestros
            ' A count above zero takes the short path: the flag is set and saved, and none of the
            ' seed data is written.
            cantidad = maestrosCtl.nCountSinParam
            If cantidad > 0 Then
                'ya hay cuentas en el plan
                paramGeneral.GenData = True
                ' The status returned by this save is not checked, so the flag may stay False if
                ' the save fails.
                paramGeneralCtl.nMod(paramGeneral, 999, 0)
            Else
                'esta en blanco el plan
                ' Si todavía no hay importación realizada
                Dim cuentasCtl As Object = New d3E5Yc.cPlanCuentas
                Dim listaCuentas As List(Of cPlanCuenta)
                ' The seed blocks need an imported chart of accounts, so an empty list stops them
                ' here. GenData stays False, which means the next start offers the import and
                ' tries again.
                listaCuentas = cuentasCtl.nfListaCuentas
                If listaCuentas.Count = 0 Then
                    Dim mensajeFalta As String = "Falta importar el plan de cuentas."
                    Dim mensajeCierre As String = "EL sistema se cerrará automáticamente."
                    ' The two messages appear as separate dialogs, in order, each with an empty
                    ' title.
                    MsgBox(mensajeFalta, , "")
                    MsgBox(mensajeCierre, , "")
                    ' Closing the window does not leave this method. Execution carries on to End
                    ' Sub, but every seed step sits in the Else branch, so none of them runs.
                    Me.Close()
                Else
                    'Moneda - Asigna Pesos
                    '////////////////////////////////////////
                    Dim paramEmpresa As Object
                    Dim paramEmpresaCtl As Object = New d3E5Yc.cEmpresa
                    ' Company record 1 is read once and kept for the whole branch. Its CondIVA
                    ' value, which is read here and never changed, picks the tax rates, the
                    ' products' rates and parameter 24 further down. The code "PES" matches the
                    ' currency seeded below.
                    paramEmpresa = paramEmpresaCtl.nGet(1)
                    paramEmpresa.Moneda = "PES"
                    paramEmpresa.IDWSFE = "2"
                    paramEmpresa.IDWSFEBonos = "4"
                    ' Only installation mode 2 sets the company's Cliente field.
                    If modoInstalacion = 2 Then
                        paramEmpresa.Cliente = "1"
                    End If
                    ' The company must be saved before the tax rates, because the rate choices
                    ' below read CondIVA from this same object.
                    resultado = paramEmpresaCtl.nMod(paramEmpresa, 999, 0)

                    Dim alicuota As Object
                    Dim alicuotaCtl As Object = New d3E5Yc.cParametros
                    ' Tax-rate records 1 to 6 are switched on or off according to CondIVA.
                    ' Example: with CondIVA = 1, record 1 is off, records 2 and 5 are on, and 3, 4
                    ' and 6 are off. With any other CondIVA, record 1 is on and the rest are off.
                    ' IIf evaluates both branches, which does no harm here because both are
                    ' constants.
                    alicuota = alicuotaCtl.nGet(1)
                    alicuota.Activo = IIf(paramEmpresa.CondIVA = 1, False, True)
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)

                    alicuota = alicuotaCtl.nGet(2)
                    alicuota.Activo = IIf(paramEmpresa.CondIVA = 1, True, False)
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)

                    ' Records 3 and 4 are switched off whatever the company's CondIVA is.
                    alicuota = alicuotaCtl.nGet(3)
                    alicuota.Activo = False
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)
                    alicuota = alicuotaCtl.nGet(4)
                    alicuota.Activo = False
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)

                    ' Record 5 follows the same rule as record 2: it is active only when CondIVA
                    ' is 1.
                    alicuota = alicuotaCtl.nGet(5)
                    alicuota.Activo = IIf(paramEmpresa.CondIVA = 1, True, False)
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)

                    ' Record 6 is always inactive. alicuotaCtl stays in scope after this point
                    ' because the product blocks reuse it to read rates 1, 2 and 5.
                    alicuota = alicuotaCtl.nGet(6)
                    alicuota.Activo = False
                    resultado = alicuotaCtl.nMod(alicuota, 999, 0)

                    ' CARGAR SUCURSAL 1 O CASA CENTRAL
                    Try
                        ' Every master block below follows the same pattern: count the fixed code,
                        ' and insert with nAlt only when the count is zero. Any exception is
                        ' caught and discarded, so one failing block does not stop the next.
                        Dim sucursal As Object = New d3E5Yc.cMaestro
                        Dim sucursalCtl As Object = New d3E5Yc.cMaestros
                        cantidad = sucursalCtl.nCount("1")
                        If cantidad = 0 Then
                            sucursal.Codigo = "1"
                            sucursal.Descripcion = "CASA CENTRAL"
                            sucursal.PtoVtaGral = 1
                            sucursal.Activo = True
                            resultado = sucursalCtl.nAlt(sucursal, 999, 0)
                        End If
                        ' Setting these to Nothing only drops the local references before the Try
                        ' ends.
                        sucursal = Nothing
                        sucursalCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        ' The depot is tied to branch code "1", the code given to the branch in
                        ' the block above.
                        Dim deposito As Object = New d3E5Yc.cMaestro
                        Dim depositoCtl As Object = New d3E5Yc.cMaestros
                        cantidad = depositoCtl.nCount("1")
                        If cantidad = 0 Then
                            deposito.Codigo = "1"
                            deposito.Descripcion = "DEPOSITO CENTRAL"
                            deposito.Sucursal = "1"
                            deposito.Activo = True
                            resultado = depositoCtl.nAlt(deposito, 999, 0)
                        End If
                        deposito = Nothing
                        depositoCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim moneda As Object = New d3E5Yc.cMaestro
                        Dim monedaCtl As Object = New d3E5Yc.cMaestros
                        ' The currency code "PES" is the same value already given to company
                        ' Moneda and later to each seeded product's Moneda.
                        cantidad = monedaCtl.nCount("PES")
                        If cantidad = 0 Then
                            moneda.Codigo = "PES"
                            moneda.Descripcion = "PESOS ARGENTINOS"
                            moneda.Local = True
                            moneda.Simbolo = "$"
                            resultado = monedaCtl.nAlt(moneda, 999, 0)
                        End If
                        moneda = Nothing
                        monedaCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim zona As Object = New d3E5Yc.cMaestro
                        Dim zonaCtl As Object = New d3E5Yc.cMaestros
                        ' Clients and providers seeded later refer to zone "1" through their Zona
                        ' field.
                        cantidad = zonaCtl.nCount("1")
                        If cantidad = 0 Then
                            zona.Codigo = "1"
                            zona.Descripcion = "ZONA GENERAL"
                            resultado = zonaCtl.nAlt(zona, 999, 0)
                        End If
                        zona = Nothing
                        zonaCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim mostrador As Object = New d3E5Yc.cMaestro
                        Dim mostradorCtl As Object = New d3E5Yc.cMaestros
                        ' The counter code for this record is "0", not the "1" used by most other
                        ' masters, so its count checks a different code.
                        cantidad = mostradorCtl.nCount("0")
                        If cantidad = 0 Then
                            mostrador.Codigo = "0"
                            mostrador.Descripcion = "MOSTRADOR"
                            resultado = mostradorCtl.nAlt(mostrador, 999, 0)
                        End If
                        mostrador = Nothing
                        mostradorCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim unidad As Object = New d3E5Yc.cMaestro
                        Dim unidadCtl As Object = New d3E5Yc.cMaestros
                        ' ValorEntero 5 and ValorDec 0 agree with the mask "####0", which has five
                        ' digit places and no decimal part.
                        cantidad = unidadCtl.nCount("UNI")
                        If cantidad = 0 Then
                            unidad.Codigo = "UNI"
                            unidad.Descripcion = "UNIDADES"
                            unidad.ValorEntero = 5
                            unidad.ValorDec = 0
                            unidad.Mascara = "####0"
                            resultado = unidadCtl.nAlt(unidad, 999, 0)
                        End If
                        unidad = Nothing
                        unidadCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'GRABAR CAJAS MAYOR
                    '////////////////////////////////
                    Try
                        ' Cash box "1" belongs to branch "1". All four payment methods seeded
                        ' later point to it through MaeCaja.
                        Dim caja As Object = New d3E5Yc.cMaestro
                        Dim cajaCtl As Object = New d3E5Yc.cMaestros
                        cantidad = cajaCtl.nCount("1")
                        If cantidad = 0 Then
                            caja.Codigo = "1"
                            caja.Descripcion = "CAJA MAYOR"
                            caja.Sucursal = "1"
                            caja.Usuario = 999
                            caja.Activa = 1
                            resultado = cajaCtl.nAlt(caja, 999, 0)
                        End If
                        caja = Nothing
                        cajaCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim ptoVenta As Object = New d3E5Yc.cMaestro
                        Dim ptoVentaCtl As Object = New d3E5Yc.cMaestros
                        ' This count is the only one that takes a second argument, the company's
                        ' EmpOperatoria. Point of sale "99" is the value given to PtoVtaSug and
                        ' PtoVtaX for both the admin user and user 1.
                        cantidad = ptoVentaCtl.nCount("99", paramEmpresa.EmpOperatoria)
                        If cantidad = 0 Then
                            ptoVenta.PtoVta = "99"
                            ptoVenta.Descripcion = "PTO VENTA 00099"
                            ptoVenta.Sucursal = "1"
                            ptoVenta.Activo = True
                            ptoVenta.NoFiscal = True
                            resultado = ptoVentaCtl.nAlt(ptoVenta, 999, 0)
                        End If
                        ptoVenta = Nothing
                        ptoVentaCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'USUARIOS
                    '////////////////////////////////
                    Try
                        Dim numeradores As Object = New d3E5Yc.cNumeradores
                        ' No existence check runs before this call, so any protection against
                        ' duplicate counters depends on nGeneraNumeradores itself.
                        numeradores.nGeneraNumeradores(MyGlobal.UserConnected, 19)
                        numeradores = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'CONDVTA
                    '////////////////////////////////
                    Try
                        Dim condVenta As Object = New d3E5Yc.cCondicionVenta
                        Dim condVentaCtl As Object = New d3E5Yc.cCondicionesVenta
                        ' Sale condition "1" is created with the same account value, 83, in all
                        ' four of its account fields.
                        cantidad = condVentaCtl.nCount("1")
                        If cantidad = 0 Then
                            condVenta.Codigo = "1"
                            condVenta.Descripcion = "GENERAL"
                            condVenta.CtaCompra = 83
                            condVenta.CtaCostoVta = 83
                            condVenta.CtaInventario = 83
                            condVenta.CtaVenta = 83
                            resultado = condVentaCtl.nAlt(condVenta, 999, 0)
                        End If
                        condVenta = Nothing
                        condVentaCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'GRABAR CLIENTES
                    '////////////////////////////////
                    Try
                        ' Client "1" links to zone "1" seeded earlier. Its CodAFIPCL of 99 is one
                        ' of the document codes listed in the provider comments below.
                        Dim cliente As Object = New d3E5Yc.cDataCuenta
                        Dim clienteCtl As Object = New d3E5Yc.cCuentas
                        cantidad = clienteCtl.nCount("1")
                        If cantidad = 0 Then
                            cliente.Codigo = "1"
                            cliente.Apellido = "CONSUMIDOR FINAL"
                            cliente.Direccion = "AV"
                            cliente.CodPostal = 5900
                            cliente.Localidad = "VILLA MARIA"
                            cliente.Provincia = "X"
                            cliente.Pais = "AR"
                            cliente.Telefono01 = "0353"
                            cliente.CondIVA = 4
                            cliente.Activo = 1
                            cliente.Zona = "1"
                            cliente.Linea = ""
                            cliente.ListaPrecio = 1
                            cliente.CondVenta = "CTDO"
                            cliente.TipoCta = "CLI"
                            cliente.CodAFIPCL = 99
                            cliente.TipoCLI = 1
                            cliente.CliMatriz = "1"
                            ' FecAlta is stored as a short date string of the current moment,
                            ' formatted by the current culture.
                            cliente.FecAlta = Now.ToShortDateString
                            resultado = clienteCtl.nAlt(cliente, 999, 0)
                        End If
                        cliente = Nothing
                        clienteCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'GRABAR PROVEEDORES
                    '////////////////////////////////
                    Try
                        ' The three sample providers, 500001 to 500003, share address, zone and
                        ' price list. They differ in name, CUIT, ProvGastos, GastoCaja, CondVenta
                        ' and DiasPlazo. Example: 500001 has ProvGastos False with CTACTE and 30
                        ' days; 500002 sets ProvGastos True; 500003 also sets GastoCaja True, with
                        ' CTDO and 0 days.
                        Dim proveedor As Object = New d3E5Yc.cDataCuenta
                        Dim proveedorCtl As Object = New d3E5Yc.cCuentas
                        cantidad = proveedorCtl.nCount("500001")
                        If cantidad = 0 Then
                            proveedor.Codigo = "500001"
                            proveedor.Apellido = "PR MERCADERIAS EJEMPLO"
                            proveedor.Direccion = "AV"
                            proveedor.CodPostal = 5900
                            proveedor.Localidad = "VILLA MARIA"
                            proveedor.Provincia = "X"
                            proveedor.Pais = "AR"
                            proveedor.Telefono01 = "0353"
                            proveedor.CondIVA = 1
                            proveedor.NroCUIT = "30156623233"
                            proveedor.Activo = 1
                            proveedor.Zona = "1"
                            proveedor.Linea = ""
                            proveedor.ListaPrecio = 1
                            proveedor.CondVenta = "CTACTE"
                            proveedor.DiasPlazo = 30
                            proveedor.TipoCta = "PRO"
                            proveedor.ProvGastos = False
                            proveedor.GastoCaja = False
                            'Codigo Documentos Afip para clientes y Proveedores
                            '|80 Cuit 96 Dni 99 Consumidor Final|
                            proveedor.CodAFIPCL = 80
                            proveedor.TipoCLI = 1
                            proveedor.FecAlta = Now.ToShortDateString
                            resultado = proveedorCtl.nAlt(proveedor, 999, 0)
                        End If
                        proveedor = Nothing
                        proveedorCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        ' Each provider has its own Try with fresh instances, so a failure on one
                        ' provider does not stop the following ones.
                        Dim proveedor As Object = New d3E5Yc.cDataCuenta
                        Dim proveedorCtl As Object = New d3E5Yc.cCuentas
                        cantidad = proveedorCtl.nCount("500002")
                        If cantidad = 0 Then
                            proveedor.Codigo = "500002"
                            proveedor.Apellido = "PR GASTOS EJEMPLO"
                            proveedor.Direccion = "AV"
                            proveedor.CodPostal = 5900
                            proveedor.Localidad = "VILLA MARIA"
                            proveedor.Provincia = "X"
                            proveedor.Pais = "AR"
                            proveedor.Telefono01 = "0353"
                            proveedor.CondIVA = 1
                            proveedor.NroCUIT = "30254156880"
                            proveedor.Activo = 1
                            proveedor.Zona = "1"
                            proveedor.Linea = ""
                            proveedor.ListaPrecio = 1
                            proveedor.CondVenta = "CTACTE"
                            proveedor.DiasPlazo = 30
                            proveedor.TipoCta = "PRO"
                            proveedor.ProvGastos = True
                            proveedor.GastoCaja = False
                            'Codigo Documentos Afip para clientes y Proveedores
                            '|80 Cuit 96 Dni 99 Consumidor Final|
                            proveedor.CodAFIPCL = 80
                            proveedor.TipoCLI = 1
                            proveedor.FecAlta = Now.ToShortDateString
                            resultado = proveedorCtl.nAlt(proveedor, 999, 0)
                        End If
                        proveedor = Nothing
                        proveedorCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        ' This provider is the only one with both ProvGastos and GastoCaja set to
                        ' True, and its payment term is 0 days.
                        Dim proveedor As Object = New d3E5Yc.cDataCuenta
                        Dim proveedorCtl As Object = New d3E5Yc.cCuentas
                        cantidad = proveedorCtl.nCount("500003")
                        If cantidad = 0 Then
                            proveedor.Codigo = "500003"
                            proveedor.Apellido = "PR GASTOS DE CAJA EJEMPLO"
                            proveedor.Direccion = "AV"
                            proveedor.CodPostal = 5900
                            proveedor.Localidad = "VILLA MARIA"
                            proveedor.Provincia = "X"
                            proveedor.Pais = "AR"
                            proveedor.Telefono01 = "0353"
                            proveedor.CondIVA = 1
                            proveedor.NroCUIT = "30145263529"
                            proveedor.Activo = 1
                            proveedor.Zona = "1"
                            proveedor.Linea = ""
                            proveedor.ListaPrecio = 1
                            proveedor.CondVenta = "CTDO"
                            proveedor.DiasPlazo = 0
                            proveedor.TipoCta = "PRO"
                            proveedor.ProvGastos = True
                            proveedor.GastoCaja = True
                            'Codigo Documentos Afip para clientes y Proveedores
                            '|80 Cuit 96 Dni 99 Consumidor Final|
                            proveedor.CodAFIPCL = 80
                            proveedor.TipoCLI = 1
                            proveedor.FecAlta = Now.ToShortDateString
                            resultado = proveedorCtl.nAlt(proveedor, 999, 0)
                        End If
                        proveedor = Nothing
                        proveedorCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'GRABAR DESCRIPCIÓN ITEM FACTURACIÓN
                    '////////////////////////////////
                    Try
                        ' Product "*" takes its tax fields from rate 5 when CondIVA is 1, and from
                        ' rate 1 otherwise. These are the same records switched on earlier for
                        ' each case. Example: with CondIVA = 2, rate 1 is the active one and
                        ' supplies CalculaIVA, PorIVA and CodAFIP.
                        Dim detalle As Object = New d3E5Yc.cProducto
                        Dim detalleCtl As Object = New d3E5Yc.cProductos
                        cantidad = detalleCtl.nCount("*")
                        If cantidad = 0 Then
                            detalle.Codigo = "*"
                            detalle.Descripcion = "DETALLE"
                            If paramEmpresa.CondIVA = 1 Then
                                ' alicuota and alicuotaCtl were declared outside this Try, so the
                                ' rate variable is reused here and overwritten.
                                alicuota = alicuotaCtl.nGet(5)
                            Else
                                alicuota = alicuotaCtl.nGet(1)
                            End If
                            detalle.CalculaIVA = alicuota.CalculaIVA
                            detalle.PorIVA1 = alicuota.PorIVA
                            detalle.CodAFIP = alicuota.CodAFIP

                            detalle.Activo = True
                            detalle.Inventariable = False
                            '///////////////////////////////////
                            detalle.Moneda = "PES"

                            ' Leo  1 registro para poder tomar las cuentas default
                            Dim cuentasDefault As Object
                            Dim cuentasDefaultCtl As Object = New d3E5Yc.cCategorias
                            ' The four default accounts are copied from category "1". An exception
                            ' raised while reading it is discarded, and this product is then not
                            ' created.
                            cuentasDefault = cuentasDefaultCtl.nGet("1")
                            detalle.Categoria = "1"
                            detalle.CtaInventario = cuentasDefault.CtaInventario
                            detalle.CtaCompra = cuentasDefault.CtaCompra
                            detalle.CtaCostoVta = cuentasDefault.CtaCostoVta
                            detalle.CtaVenta = cuentasDefault.CtaVenta

                            detalle.FecAlta = Now.ToShortDateString
                            ' The product controller's nAlt is called with two more named
                            ' arguments, nVecesCodProv and nVecesCodBarra, both set to 1.
                            resultado = detalleCtl.nAlt(detalle, 999, 0, nVecesCodProv:=1, nVecesCodBarra:=1)
                        End If
                        detalle = Nothing
                        detalleCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim detalle As Object = New d3E5Yc.cProducto
                        Dim detalleCtl As Object = New d3E5Yc.cProductos
                        cantidad = detalleCtl.nCount("**")
                        If cantidad = 0 Then
                            detalle.Codigo = "**"
                            detalle.Descripcion = "AJUSTE CTACTE"
                            ' Product "**" follows the same pattern as "*", but uses rate 2
                            ' instead of rate 5 when CondIVA is 1. Rate 2 was also switched on for
                            ' that case.
                            If paramEmpresa.CondIVA = 1 Then
                                alicuota = alicuotaCtl.nGet(2)
                            Else
                                ' Tomo NO GRAVADO PORQ EN LA COMPRAVENTA SE
                                ' CALCULAN LOS AJUSTES DE IVA 
                                alicuota = alicuotaCtl.nGet(1)
                            End If
                            detalle.CalculaIVA = alicuota.CalculaIVA
                            detalle.PorIVA1 = alicuota.PorIVA
                            detalle.CodAFIP = alicuota.CodAFIP

                            detalle.Activo = True
                            detalle.Inventariable = False
                            '///////////////////////////////////
                            detalle.Moneda = "PES"

                            ' Leo  1 registro para poder tomar las cuentas default
                            Dim cuentasDefault As Object
                            Dim cuentasDefaultCtl As Object = New d3E5Yc.cCategorias
                            cuentasDefault = cuentasDefaultCtl.nGet("1")
                            detalle.Categoria = "1"
                            detalle.CtaInventario = cuentasDefault.CtaInventario
                            detalle.CtaCompra = cuentasDefault.CtaCompra
                            detalle.CtaCostoVta = cuentasDefault.CtaCostoVta
                            detalle.CtaVenta = cuentasDefault.CtaVenta

                            detalle.FecAlta = Now.ToShortDateString
                            resultado = detalleCtl.nAlt(detalle, 999, 0, nVecesCodProv:=1, nVecesCodBarra:=1)
                        End If
                        detalle = Nothing
                        detalleCtl = Nothing
                    Catch ex As Exception
                    End Try

                    '////////////////////////////////
                    'MEDIOS DE PAGO CAJA MAYOR
                    '////////////////////////////////
                    Try
                        ' All four payment methods share one controller and one Try, so an
                        ' exception stops the rest of this block. A new cMedioPago is created
                        ' before each code so that fields set on one, such as EFECaja, do not
                        ' carry over to the next.
                        Dim medioPago As Object = New d3E5Yc.cMedioPago
                        Dim medioPagoCtl As Object = New d3E5Yc.cMediosPago
                        cantidad = medioPagoCtl.nCount("EFECM")
                        If cantidad = 0 Then
                            medioPago.Codigo = "EFECM"
                            medioPago.Descripcion = "EFECTIVO CAJA MAYOR"
                            medioPago.TipoMCP = "EFECTIVO"
                            ' Only the cash method gets CtaCon 9 and EFECaja. Cheques, cards and
                            ' other methods all use CtaCon 10.
                            medioPago.CtaCon = 9
                            medioPago.MaeCaja = "1"
                            medioPago.Activo = True
                            medioPago.EFECaja = True
                            resultado = medioPagoCtl.nAlt(medioPago, 999, 0)
                        End If

                        medioPago = New d3E5Yc.cMedioPago
                        cantidad = medioPagoCtl.nCount("CHECM")
                        If cantidad = 0 Then
                            medioPago.Codigo = "CHECM"
                            medioPago.Descripcion = "CHEQUES RECIBIDOS CAJA MAYOR"
                            medioPago.TipoMCP = "CHEQUES"
                            medioPago.CtaCon = 10
                            medioPago.MaeCaja = "1"
                            medioPago.Activo = True
                            resultado = medioPagoCtl.nAlt(medioPago, 999, 0)
                        End If

                        medioPago = New d3E5Yc.cMedioPago
                        cantidad = medioPagoCtl.nCount("TARCM")
                        If cantidad = 0 Then
                            medioPago.Codigo = "TARCM"
                            medioPago.Descripcion = "TARJETAS CAJA MAYOR"
                            medioPago.TipoMCP = "TARJETAS"
                            medioPago.CtaCon = 10
                            medioPago.MaeCaja = "1"
                            medioPago.Activo = True
                            resultado = medioPagoCtl.nAlt(medioPago, 999, 0)
                        End If

                        medioPago = New d3E5Yc.cMedioPago
                        cantidad = medioPagoCtl.nCount("OTRCM")
                        If cantidad = 0 Then
                            medioPago.Codigo = "OTRCM"
                            medioPago.Descripcion = "OTROS MEDIOS CAJA MAYOR"
                            medioPago.TipoMCP = "OTROSMCP"
                            medioPago.CtaCon = 10
                            medioPago.MaeCaja = "1"
                            medioPago.Activo = True
                            resultado = medioPagoCtl.nAlt(medioPago, 999, 0)
                        End If
                        medioPago = Nothing
                        medioPagoCtl = Nothing
                    Catch ex As Exception
                    End Try

                    Try
                        Dim parametro As Object
                        Dim parametroCtl As Object = New d3E5Yc.cParametros
                        ' An Id of 0 is taken to mean no parameter record exists, and then that
                        ' parameter is left untouched. Parameter 10 receives "EFECM", the code of
                        ' the cash payment method seeded above.
                        parametro = parametroCtl.nGet(3, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "1"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = parametroCtl.nGet(4, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "1"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = parametroCtl.nGet(5, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "1"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = parametroCtl.nGet(10, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "EFECM"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = parametroCtl.nGet(17, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "1"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        ' Parameter 24 mirrors the rate choice used for product "*". Example: with
                        ' CondIVA = 1 it stores "5", and with any other CondIVA it stores "1".
                        parametro = parametroCtl.nGet(24, 999)
                        If parametro.Id <> 0 Then
                            If paramEmpresa.CondIVA = 1 Then
                                parametro.V01 = "5"
                            Else
                                parametro.V01 = "1"
                            End If
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = parametroCtl.nGet(25, 999)
                        If parametro.Id <> 0 Then
                            parametro.V01 = "1"
                            resultado = parametroCtl.nMod(parametro, 999, 0)
                        End If
                        parametro = Nothing
                        parametroCtl = Nothing
                    Catch ex As Exception
                    End Try

                    'Create User Perfiles 
                    Try
                        Dim usuarioAdmin As Object
                        Dim usuarioCtl As Object = New d3E5Yc.cParametros
                        ' The admin settings point to branch "1", depot "1" and point of sale 99,
                        ' all seeded above. This save passes MyGlobal.UserConnected where most
                        ' saves here pass 999.
                        usuarioAdmin = usuarioCtl.nGet(999)
                        With usuarioAdmin
                            .TopeDto1 = 100
                            .TopeDto2 = 100
                            .Liberador = True
                            .Sucursal = "1"
                            .Deposito = "1"
                            .PtoVtaSug = 99
                            .ValorSkin = "0"
                            .PtoVtaX = 99
                        End With
                        ' In mode 2 the skin set inside the With block is overwritten before the
                        ' save.
                        If modoInstalacion = 2 Then
                            usuarioAdmin.ValorSkin = "1"
                        End If
                        resultado = usuarioCtl.nMod(usuarioAdmin, MyGlobal.UserConnected, 0)
                        ' nActualizaMCPxUsuarioEFE runs only when the admin save returned "0", and
                        ' its own result becomes the new resultado.
                        If resultado = "0" Then
                            resultado = usuarioCtl.nActualizaMCPxUsuarioEFE
                        End If
                    Catch ex As Exception
                    End Try

                    If modoInstalacion = 2 Then
                        Try
                            Dim param20 As Object
                            Dim param20Ctl As Object = New d3E5Yc.cParametros
                            ' These two parameters are read with nGetParam and have no Id check,
                            ' so they are modified and saved whatever the read returned.
                            param20 = param20Ctl.nGetParam(20, 999)
                            param20.V01 = "1"
                            resultado = param20Ctl.nMod(param20, MyGlobal.UserConnected, 0)

                            Dim param27 As Object
                            Dim param27Ctl As Object = New d3E5Yc.cParametros
                            param27 = param27Ctl.nGetParam(27)
                            param27.V01 = "1"
                            resultado = param27Ctl.nMod(param27, MyGlobal.UserConnected, 0)

                            ' User 1 gets the same branch, depot, point of sale and discount
                            ' limits as the admin. It also gets extra price and discount flags
                            ' that the admin update does not touch.
                            Dim usuarioUno As Object = New d3E5Yc.cDataUsuario
                            Dim usuarioUnoCtl As Object = New d3E5Yc.cParametros
                            With usuarioUno
                                .Usuario = 1
                                .Nombre = "USUARIO 1"
                                .Clave = "1"
                                .TopeDto1 = 100
                                .TopeDto2 = 100
                                .Liberador = True
                                .Sucursal = "1"
                                .Deposito = "1"
                                .PtoVtaSug = 99
                                .ValorSkin = "0"
                                .PtoVtaX = 99
                                .ModPrecios = 1
                                .SoloUnitario = True
                                .ModDtos = False
                                .ModListaPrecio = False
                                .VueltoContado = True
                            End With

                            ' The follow-up steps form a chain, each running only while resultado
                            ' is still "0": permissions, then the user's cash box, then the MCP
                            ' update.
                            resultado = usuarioUnoCtl.nAlt(usuarioUno, MyGlobal.UserConnected, 0)
                            If resultado = "0" Then
                                Dim permisos As Object = New d3E5Yc.cDataCuenta
                                ' The permissions call's return value is not assigned, so the
                                ' check on the next step still sees the status from nAlt.
                                permisos.GeneraPermisosxUsuario(modoInstalacion)
                            End If
                            If resultado = "0" Then
                                Dim cajaUsuario As Object = New d3E5Yc.cCuentas
                                resultado = cajaUsuario.nGeneraCajaxUsuario
                            End If
                            If resultado = "0" Then
                                resultado = usuarioUnoCtl.nActualizaMCPxUsuarioEFE
                            End If
                        Catch ex As Exception
                        End Try
                    End If

                    ' The flag is set once every block has run, whatever each one returned.
                    ' Exceptions were discarded, so a block that failed is not attempted again on
                    ' a later start.
                    paramGeneral.GenData = True
                    ' The status of this final save is ignored, like the save in the branch for
                    ' existing data.
                    paramGeneralCtl.nMod(paramGeneral, 999, 0)
                End If
            End If
        End If

    End Sub

End Class
