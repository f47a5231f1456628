' Two startup routines for the main form share state through MyGlobal. The first fills header
' captions with the screen size, user, work date and company name, and rebuilds per-user
' permissions. The load handler closes the form when bActualiza is set. Otherwise it runs
' EMPRESAS, rebuilds permissions and moves company 1's Valor from 48 to 49 to 50, reassigning
' inherited transactional-module permissions at each step.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    Private Sub CargaDatosPrincipal()
        'resolucion de la pantalla
        Dim res As Size
        ' This is the full primary-monitor size, not the usable work area.
        res = SystemInformation.PrimaryMonitorSize
        MyGlobal.winWidth = res.Width
        MyGlobal.winHeight = res.Height
        lblMainUsuario.Caption = MyGlobal.UserName
        lblMainFecha.Caption = MyGlobal.FechaTrabajo
        lblResolution.Caption = "Resolucion Optima 1366x768 o superior. (Actual: " + MyGlobal.winWidth.ToString() + "x" + MyGlobal.winHeight.ToString() + ")"

        Dim oEmpresa As cDataEmpresa
        Dim oEmpresaCtl As New cEmpresa
        oEmpresa = oEmpresaCtl.nGet(MyGlobal.EmpresaUNI)
        lblMainEmpresa.Caption = oEmpresa.Denominacion
        MyGlobal.EmpresaDET = lblMainEmpresa.Caption

        Dim oMiscellaneo As New cMiscellaneous()
        oMiscellaneo.GeneraPermisosxUsuario(MyGlobal.Version)

        ' Company 1 is loaded here whatever EmpresaUNI holds.
        MyGlobal.eGLOEmpresa = oEmpresaCtl.nGet(1)
    End Sub
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If bActualiza Then
            Me.Close()
        Else
            EMPRESAS()
            Dim oMiscellaneo As New cMiscellaneous()
            oMiscellaneo.GeneraPermisosxUsuario(MyGlobal.Version)
            Dim oEmpresa As cDataEmpresa
            Dim oEmpresaCtl As New cEmpresa
            oEmpresa = oEmpresaCtl.nGet(1)
            ' At 49, the value is set to 50 and saved, and the form closes. A company at 48
            ' therefore needs two loads to reach 50.
            If oEmpresa.Valor = 49 Then
                Dim oMaestro As cProgMaestros
                oMaestro = New cProgMaestros
                oMaestro.AsignaPermisosModulosTransaccionalesHeredados()
                oEmpresa.Valor = 50
                oEmpresa.Reproc = True
                oEmpresaCtl.nMod(oEmpresa, 999, 0)
                Me.Close()
            Else
                ' At 48, the value is raised to 49 without closing, and loading continues.
                If oEmpresa.Valor = 48 Then
                    Dim oMaestro As cProgMaestros
                    oMaestro = New cProgMaestros
                    oMaestro.AsignaPermisosModulosTransaccionalesHeredados()
                    oEmpresa.Valor = 49
                    oEmpresa.Reproc = True
                    oEmpresaCtl.nMod(oEmpresa, 999, 0)
                End If
                ' With Version 2, three bar items are hidden for every user except 999.
                If MyGlobal.Version = 2 And MyGlobal.UserConnected <> 999 Then
                    butConsTesoSCli.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    butAcceConsSCli.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                    butTranTesoAj2N.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
                End If
            End If
        End If
    End Sub
End Class
