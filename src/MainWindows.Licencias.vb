' Refreshes the local license from a licensing web service. It reads a stored token from the
' encrypted parameter rows and sends it to the service, then decrypts the reply. Only when the
' reply echoes the same token does it write the returned date and values into parameter rows, the
' company record and an audit row, and clear session-log entries. The form fields bAmbitoButtonLic
' and bLicenciaINACTIVA link this routine to the rest of the form. The first decides whether
' results are shown and the form closes; the second is set here.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

#Region " MANEJO DE LICENCIAS "

    Private Sub Ex08()
        Dim sMsg As String = ""
        Dim sTitle As String = ""
        Dim bActualizoOk As Boolean = False
        Dim sMSGError As String = "0"
        Dim dRParam As Object = New Object
        Dim dRParamWCon As Object = New cParamCripto

        ' Lookup keys are passed in encrypted form, so every nGet call encrypts its numeric key
        ' first. On the success path sAux is overwritten before it is used.
        dRParam = dRParamWCon.nGet(UFunc.UFunciones.Encriptar(CStr(25)))
        Dim sAux As String = UFunc.UFunciones.Desencriptar(dRParam.glytdfq)
        dRParam = dRParamWCon.nGet(UFunc.UFunciones.Encriptar(CStr(39)))
        Dim sToken As String = UFunc.UFunciones.Desencriptar(dRParam.oifgvbwt)
        Dim sKeySRV As String = ""
        Dim wsLicencias As Object = New LicenciasStandIn.ServicioLicencias
        Dim dFilaSRV As Object = New Object
        Try
            ' Any exception inside this Try is reported as a connection failure. That includes
            ' errors from decryption, conversions and database writes.
            dFilaSRV = wsLicencias.ObtenerLicencia(sToken)
            dFilaSRV = UFunc.UFunciones.DesEncriptaLicencia(dFilaSRV)
            ' A token mismatch writes nothing and only sets the rejection messages.
            If sToken = dFilaSRV.nbcrtd5sokhfr Then
                ' CDate is assigned to a String, so the date is turned back into text using the
                ' current culture's format.
                sAux = CDate(dFilaSRV.fgtszcm6ygdfp)

                dRParam = dRParamWCon.nGet(UFunc.UFunciones.Encriptar(CStr(25)))
                dRParam.glytdfq = UFunc.UFunciones.Encriptar(sAux)
                dRParamWCon.nMod(dRParam, 999, 0)

                dRParam = dRParamWCon.nGet(UFunc.UFunciones.Encriptar(CStr(30)))
                dRParam.vfdpokhg = UFunc.UFunciones.Encriptar(dFilaSRV.unrs75vfas3dp)
                dRParamWCon.nMod(dRParam, 999, 0)

                dRParam = dRParamWCon.nGet(UFunc.UFunciones.Encriptar(CStr(33)))
                dRParam.vfdpokhg = UFunc.UFunciones.Encriptar(dFilaSRV.aic7yhgfs4hd7)
                Dim dR, dRWCon As Object
                Try
                    ' If the reply cannot give this flag, the license is treated as active.
                    Me.bLicenciaINACTIVA = dFilaSRV.tbc5adew9nb6d
                Catch e As Exception
                    Me.bLicenciaINACTIVA = False
                End Try
                dRParamWCon.nMod(dRParam, 999, 0)

                dR = New Object
                dRWCon = New cEmpresa
                dR = dRWCon.nGet(1)
                ' A company number of 0 means no row was found. Nothing more is written, no
                ' message is set and bActualizoOk stays False.
                If dR.NroEmpresa <> 0 Then
                    dR.Denominacion = dFilaSRV.xhgvbcrx1kyrb
                    dR.CondIVA = CInt(dFilaSRV.hyrcbga2onccr)
                    dR.NroCUIT = dFilaSRV.nbtdñpiyt3vae
                    dR.PorIVA1 = CDec(dFilaSRV.oopgr4syngawe)
                    dR.FechaSistema = CDate(dFilaSRV.fgtszcm6ygdfp)
                    dR.EmpOperatoria = CLng(dFilaSRV.igo86fs54nf7s)
                    ' Defaults are filled only when the field is 0, so existing values are kept.
                    If dR.IDWSFE = 0 Then dR.IDWSFE = 2
                    If dR.IDWSFEBonos = 0 Then dR.IDWSFEBonos = 4
                    dR.MultiCUIT = CLng(dFilaSRV.bg4draswwe9h6)
                    dR.EmpSoporte = CInt(dFilaSRV.l9ibc4dqwa65f)

                    sMSGError = dRWCon.nMod(dR, 999, 0)

                    ' Only a return of "0" counts as success.
                    If sMSGError = "0" Then
                        Dim daAs As Object = New cServiciosWeb
                        Dim sDesc As String = ""

                        sMSGError = daAs.nActualizaCUITWS(dR.NroCUIT, sDesc)
                        ' Success comes from the service reply, not from the writes below. Their
                        ' returned codes are overwritten without being checked.
                        bActualizoOk = dFilaSRV.uyfbfdrs7ccgf

                        Dim dRAud As Object = New cAuditEmpresa
                        Dim dRAudWCon As Object = New cAuditEmpresa
                        dRAud.EmpOperatoria = dR.EmpOperatoria
                        dRAud.Denominacion = dR.Denominacion
                        dRAud.NroCUIT = dR.NroCUIT
                        dRAud.CondIVA = dR.CondIVA
                        dRAud.PorIVA1 = dR.PorIVA1
                        sMSGError = dRAudWCon.nAlt(dRAud, 999, 0)
                        sMSGError = dRAudWCon.nMod(dRAud, 999, 0)

                        Dim dRLogWCon As Object = New cLogSesion
                        sMSGError = dRLogWCon.nBajaxNullMachineName()

                    Else
                        sMsg = "Error al actualizar la tabla EMPRESA."
                    End If
                End If

            Else
                sMsg = "El Proceso no se pudo completar."
                sTitle = "El KeyToken recibido no corresponde con el enviado al servidor de licencias."
            End If
        Catch exe As Exception
            sMsg = "El Proceso no se pudo completar."
            sTitle = "Falló la conexión con el servidor de licencias."
        End Try


        ' The success text replaces any message set earlier.
        If bActualizoOk Then
            sMsg = "Licencia Actualizada Correctamente."
            sTitle = "EL sistema se cerrará automáticamente."
        End If

        ' Messages and the automatic close happen only when bAmbitoButtonLic is set. Otherwise the
        ' routine runs silently.
        If Me.bAmbitoButtonLic Then
            If sMsg.Trim.Length > 0 Then
                MsgBox(sMsg, MsgBoxStyle.OkOnly, "")
            End If
            If sTitle.Trim.Length > 0 Then
                MsgBox(sTitle, MsgBoxStyle.OkOnly, "")
            End If
            If bActualizoOk = True Then
                Me.Close()
            End If

        End If
    End Sub


#End Region


End Class
