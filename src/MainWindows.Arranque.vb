' Fq8k runs the main window's startup sequence. On first entry (bFinaliza False) it hides the
' ribbon and builds it, adding any add-on pages that cRibAddOns reports. It then works out the
' licence state from encrypted parameters and the dates, shows the login dialog and runs data
' upkeep routines. If login is refused or cancelled, it sets bFinaliza, closes the form and
' returns. Otherwise, and also on later entries that still have a connected user, it records the
' working environment, settles parameter 35, shows the start notice and ends with the bank and
' costing checks.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    Private Sub Fq8k()
        ' An empty culture name gives the invariant culture. Setting it on the thread means the
        ' ToShortDateString text stored in FechaTrabajo is written and parsed back by
        ' Convert.ToDateTime under the same date format.
        Dim culture As New System.Globalization.CultureInfo("")
        System.Threading.Thread.CurrentThread.CurrentCulture = culture
        Dim v As String

        If bFinaliza = False Then

            lblMainEmpresa.Caption = ""
            lblMainUsuario.Caption = ""
            lblMainFecha.Caption = ""

            MyRibbon.Visible = False
            MyRibbon.Enabled = False

            VerificaConexion()
            ' VerificaConexion can dispose the form, so startup stops here rather than touching
            ' disposed controls.
            If IsDisposed Then Exit Sub
            Ex08()

            MyRibbon.Pages.Clear()
            MyRibbon.Pages.Add(pagAcce)
            MyRibbon.Pages.Add(pagConf)
            MyRibbon.Pages.Add(pagProc)
            MyRibbon.Pages.Add(pagSali)

            '------------------------------------------------------------------------
            Dim objRibMaster As New cRibAddOns
            Dim blnOk As Boolean = False
            Dim objRibServTec As Object
            ' Each add-on is probed through ByRef-style outputs: blnOk reports whether a page
            ' exists and objRibServTec receives it.
            Call objRibMaster.ObtieneRibServTecnico(blnOk, objRibServTec, Me)
            If blnOk = True Then
                MyRibbon.Pages.Add(objRibServTec)
                ' Removing and re-adding pagSali after every add-on page keeps the exit page as
                ' the last tab.
                MyRibbon.Pages.Remove(pagSali)
                MyRibbon.Pages.Add(pagSali)

                Call ConectaItemsAddOn("ButST")
            End If
            '------------------------------------------------------------------------
            '------------------------------------------------------------------------

            objRibMaster = New cRibAddOns
            ' The output object and flag are reset before each probe, so a failed probe cannot
            ' re-add the page from the previous one.
            objRibServTec = New Object
            blnOk = False
            Call objRibMaster.ObtieneRibTiendaNube(blnOk, objRibServTec, Me)
            If blnOk = True Then
                MyRibbon.Pages.Add(objRibServTec)
                MyRibbon.Pages.Remove(pagSali)
                MyRibbon.Pages.Add(pagSali)

                Call ConectaItemsAddOn("ButTN")
            End If
            objRibMaster = Nothing

            '------------------------------------------------------------------------

            objRibMaster = New cRibAddOns
            objRibServTec = New Object
            blnOk = False
            Call objRibMaster.ObtieneRibWebMayorista(blnOk, objRibServTec, Me)
            If blnOk = True Then
                MyRibbon.Pages.Add(objRibServTec)
                MyRibbon.Pages.Remove(pagSali)
                MyRibbon.Pages.Add(pagSali)

                Call ConectaItemsAddOn("ButWM")
            End If
            objRibMaster = Nothing

            '------------------------------------------------------------------------
            '------------------------------------------------------------------------

            objRibMaster = New cRibAddOns
            objRibServTec = New Object
            blnOk = False
            Call objRibMaster.ObtieneRibSalesForce(blnOk, objRibServTec, Me)
            If blnOk = True Then
                MyRibbon.Pages.Add(objRibServTec)
                MyRibbon.Pages.Remove(pagSali)
                MyRibbon.Pages.Add(pagSali)

                Call ConectaItemsAddOn("ButSF")
            End If
            objRibMaster = Nothing
            '------------------------------------------------------------------------
            '------------------------------------------------------------------------

            bAmbitoButtonLic = False

            ' The licence starts as True but is overwritten below by the computed bActiva.
            MyGlobal.Licencia = True

            Dim objEncriptacion As Object = New cParamCripto
            Dim objXX As Object = New Object
            objXX = New Object

            objXX = objEncriptacion.nGet(UFunc.UFunciones.Encriptar(25))
            ' Parameters 25 and 30 hold the licence date and the version as encrypted text in the
            ' fields shown. The version must convert with CInt, or startup fails here.
            Dim strFechaLicencia As String = UFunc.UFunciones.Desencriptar(objXX.glytdfq)

            objXX = New Object
            objXX = objEncriptacion.nGet(UFunc.UFunciones.Encriptar(30))
            Dim strVersion As String = UFunc.UFunciones.Desencriptar(objXX.vfdpokhg)

            MyGlobal.Version = CInt(strVersion)
            '------------------------------------------------------------------------
            Dim objUpgrade As New cServidor
            Dim dtFecha As Date = objUpgrade.nObTieneFechaCAB

            ' The working date is always the local clock's date, not the server's.
            MyGlobal.FechaTrabajo = Date.Now.ToShortDateString
            '------------------------------------------------------------------------
            Dim dtFechaLicencia As Date
            Dim dtFechaTrabajo As Date
            Dim dtFechaServerGestion As Date
            Try
                dtFechaLicencia = Convert.ToDateTime(strFechaLicencia)
                dtFechaTrabajo = Convert.ToDateTime(MyGlobal.FechaTrabajo)
                Try
                    ' If the server date cannot be converted, the local working date is used
                    ' instead, so only a bad licence or working date marks the licence inactive.
                    dtFechaServerGestion = Convert.ToDateTime(dtFecha)
                Catch ex As Exception
                    dtFechaServerGestion = dtFechaTrabajo
                End Try

                bActiva = True
            Catch ex As Exception
                dtFechaLicencia = Nothing
                bActiva = False
            End Try

            Dim iDias As Integer = 0

            ' Days left are counted from the later of the local and server dates, so moving the
            ' local clock back does not extend the licence. Example: local 10 Jan, server 12 Jan,
            ' licence 20 Jan gives 8 days.
            If dtFechaTrabajo >= dtFechaServerGestion Then
                iDias = DateDiff(DateInterval.Day, dtFechaTrabajo, dtFechaLicencia)
            Else
                iDias = DateDiff(DateInterval.Day, dtFechaServerGestion, dtFechaLicencia)
            End If

            If bActiva = True Then

                ' An expired or same-day licence is stored as 0 days and inactive. When conversion
                ' failed, the count is not clamped and keeps whatever DateDiff returned.
                If iDias <= 0 Then
                    iDias = 0
                    bActiva = False
                Else
                    If iDias <= 90 Then bActiva = True
                End If

            End If

            MyGlobal.Licencia = bActiva
            MyGlobal.FechaLicencia = strFechaLicencia
            MyGlobal.DiasLicencia = iDias

            '------------------------------------------------------------------------
            Ingreso = True
            ' CancelaEXE blocks the login dialog entirely after the message.
            If MyGlobal.CancelaEXE = True Then
                MsgBox("Discontinuado...")
                Ingreso = False
            End If

            '------------------------------------------------------------------------
            If Ingreso Then

                Dim frmX As New frmLogin
                frmX.Owner = Me
                frmX.Focus()
                frmX.ShowDialog()

                ' Only a successful login selects company 1, loads the main data and applies the
                ' user's ribbon access. Any other outcome leads to the shutdown below.
                If frmX.nLogin = True Then
                    MyGlobal.EmpresaUNI = 1 '' Por Default la empresa...!
                    Call CargaDatosPrincipal()
                    Call nSetAccesoXususRibbonRib()
                Else
                    Ingreso = False
                End If

                frmX.Dispose()
                frmX = Nothing

            End If

            If Ingreso = False Then
                ' Setting bFinaliza means any later call takes the else branch instead of
                ' repeating this setup.
                bFinaliza = True
                Me.Close()
                Exit Sub
            End If
            Dim objParametros2 As New Object
            Dim objParam2 As New cMaestros


            '----------------------------------------------------------
            objParametros2 = objParam2.nGet(1)
            ' When the Valor of cMaestros record 1 is below 54, numerator generation runs with
            ' arguments 999 and 19.
            If objParametros2.Valor < 54 Then
                Dim objXparam As New cNumeradores
                objXparam.nGeneraNumeradores(999, 19)
            End If
            '----------------------------------------------------------
            Dim ObjXnum2 As New cNumeradores
            ObjXnum2.nGeneraRecargoCuotaCero()
            Dim objParamX As New Object
            objParamX = Funciones.GetParam(17, MyGlobal.UserConnected)
            ' Cotizacion generation for today runs only when parameter 17 has V01 equal to "1".
            If objParamX.V01 = "1" Then
                Dim objCotizaciones As New cCotizaciones
                Call objCotizaciones.nGeneraCotizacion(Now.ToShortDateString)
            End If
            Dim objpp1 As New cPeriodo
            Dim objXx1 As New cPeriodo
            objpp1.Anio = Now.Year
            objpp1.Mes = Now.Month
            ' Registers the current year and month as a cPeriodo through nAlt. The returned text
            ' in v is not checked before being reused.
            v = objXx1.nAlt(objpp1, 999, 0)
            ' KeyPreview lets the form receive key events before the focused control.
            KeyPreview = True
            '----------------------------------------------------------
            Call AplicaEdicion(MyGlobal.Version)
            Call CompletaCuentasDefault()

        Else
            ' A repeat entry with no connected user closes the form and skips everything below.
            If MyGlobal.UserConnected = 0 Then Me.Close() : Exit Sub
        End If

        Dim objPuff As New Object
        Dim objPuffCux As New cEmpresa
        Dim objEmpresa As New Object
        Dim MyPuffCUX As String

        Dim objEmpresaCux As New cEmpresa
        Dim objEntorno As New cEntorno
        Dim objEntornoCux As New cEntornos


        ' The operating company number is read from cEmpresa record 1 and used to load that
        ' company. MyPuffCUX goes in empty, and whatever it holds afterwards becomes both Base1
        ' and Base2 of the environment entry.
        objPuff = objPuffCux.nGet(1)


        MyPuffCUX = ""


        objEmpresa = objEmpresaCux.nGet(objPuff.EmpOperatoria, MyPuffCUX)
        objEntorno.Id = objEmpresa.EmpOperatoria

        objEntorno.MachineName = MyGlobal.MachineNAME
        objEntorno.Detalle = objEmpresa.Denominacion

        objEntorno.Base1 = MyPuffCUX
        objEntorno.Base2 = MyPuffCUX
        v = objEntornoCux.nAlt(objEntorno, 999, 0)


        Call objEntornoCux.nGeneraEntradasEntornoMultiCUIT

        Call RegistrarOpcionesMenu()

        Dim objParam35 As New Object
        Dim objParamCux As New cParametros

        objParam35 = objParamCux.nGetParam(35)

        ' A V01 of "9" is resolved once, to "1" for companies numbered 95 or higher and to "0"
        ' otherwise, and saved. Later runs therefore skip this block.
        If objParam35.V01 = "9" Then
            If objPuff.EmpOperatoria >= 95 Then
                objParam35.V01 = "1"
            Else
                objParam35.V01 = "0"
            End If
            v = objParamCux.nMod(objParam35, MyGlobal.UserConnected, 0)
        End If
        '------------------------------------------------------------------------
        If Ingreso = True And bLicenciaINACTIVA = False Then
            Dim frmX As New fAvisoInicio
            ' ControlCodBarAPI is called on one instance while a separate new instance is the one
            ' shown.
            Call frmX.ControlCodBarAPI
            Dim fFrmX As New fAvisoInicio
            Call fFrmX.ShowDialog
            Call fFrmX.Dispose
            fFrmX = Nothing
        End If

        '------------------------------------------------------------------------
        Dim objBanco As New cBancos
        v = objBanco.nControlTRFBanco_Disponibles()

        Dim objCosteo As New cCosteo
        v = objCosteo.nActualizaMestroCosteo()

        ' Only the costing update's result is reported. Any text other than "0" is shown as an
        ' error message.
        If v <> "0" Then MessageBox.Show(v, "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub


End Class
