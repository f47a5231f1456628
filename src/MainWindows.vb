' Main form whose VerificaConexion reads a stored connection string, tests it, then tests a second
' stored one, and closes the form unless both tests return "0". It then may apply a
' machine-specific connection change and an alias passed as the first command-line argument, which
' can override the connection and set bProcAuto. The skin is applied through CargaSkin only after
' both tests pass. Many ribbon and button fields are declared as late-bound Object.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form


    Private Ingreso As Boolean = True
    Private bActiva As Boolean = True
    Private bAmbitoButtonLic As Boolean = False

    Protected cPARSucursal As String = ""
    Protected nPARPtoVta As Integer = 0
    Protected cPARDeposito As String = ""
    Protected cLinePARSucursal As String = ""
    Protected nLinePARPtoVta As Integer = 0
    Protected cLinePARDeposito As String = ""

    Protected bProcAuto As Boolean = False
    Protected bFinaliza As Boolean = False
    Protected bActualiza As Boolean = False

    Protected bLicenciaINACTIVA As Boolean = False

    ''' <summary>
    ''' Fields declared with Dim and no type are Object, so any member access on them is resolved at
    ''' run time.
    ''' </summary>
    Dim pagSali
    Dim ribConfGene
    Dim ribConfVent
    Dim ribConfInve
    Dim butConfVentLoca
    Dim butConfInveRubr
    Dim butConfInveSubr
    Dim butConfInveCate
    Dim butConfInveUMed
    Dim ribMaesVent
    Dim ribMaesFina
    Dim ribMaesInve
    Dim butMaesVentCond
    Dim butMaesInveMoPR
    Dim butMaesCompProv
    Dim ribTranVent
    Dim butTranVentPedi
    Dim butTranInveAjuI
    Dim butTranTesoAjuP
    Dim butTranTesoAjuN
    Dim ribConsVent
    Dim ribConsFina
    Dim ribConsComp
    Dim ribConsInve
    Dim ribConsTeso
    Dim butVentZona
    Dim butConfVentVend
    Dim butConfVentCana
    Dim butConfVentLine
    Dim butMaesVentCCT1
    Dim butMaesVentCCT2
    Dim butMaesVentCCT3
    Dim butMenuTranPEDI, butTranCompFGas, butAcceMaesPrES, butMaesInvePrOUT, butTranFinaAsEr, butTranVentPedi2, butTranVentPedi3, butTranVentPrep, butMenuTranVent As Object

    Private _
    lblMainUsuario As Object, lblMainFecha As Object, lblResolution As Object,
    lblMainEmpresa As Object, butConsTesoSCli As Object, butAcceConsSCli As Object, butTranTesoAj2N As Object, pagAcce As Object, pagConf As Object, pagProc As Object, lblMainVersion As Object, ribConfFina As Object, ribConfComp As Object, butConfGeneSucu As Object, butConfTesoCaja As Object, butConfInveCoAj As Object, butConfTesoCoAj As Object, butParaPara As Object, butConfGeneFEWS As Object, ribConfTeso As Object, butMaesInveProd As Object, butMaesInveDepo As Object, butMaesInveBarr As Object, butMaesInveImPR As Object, butImpClientes As Object, ribTranFina As Object, ribTranComp As Object, ribTranInve As Object, ribTranTeso As Object, butTranInveAjuE As Object, butTranInveTran As Object, butTranTesoReci As Object, butTranTesoDepo As Object, butConsInveStoc As Object, butConsTesoPCaj As Object, butConsTesoDisp As Object, butConfInveSCa1 As Object, butConfInveSCa2 As Object, butConfInveSCa3 As Object, butConfInveSCa4 As Object, butConfInveSCa5 As Object, butConfInveSCa6 As Object, butTranVentNCr1 As Object, butConsMercPend As Object, butConsMercPFac As Object, butConsMercRFac As Object, butMaesInvePrES As Object, butAcceMaesPrOUT As Object, butMaesFinaPCon As Object, butMaesFinaPFis As Object, butTranFinaAsie As Object, butConfInveTrf1 As Object, butSalir As Object, butTranVentAPos As Object, butTranVentANeg As Object


    Public Sub VerificaConexion()

        Dim oConexion As New LANNOVIA_CONEX, bConexOk As Boolean = False, cConexPro As String = "", cConexMig As String = "", cResult As String

        ' With no stored string, an encrypted default is built and the connection dialog is shown,
        ' but bConexOk stays False, so the form is closed afterwards.
        cConexPro = UFunc.UFunciones.LeeXML("cadena") : If String.IsNullOrEmpty(cConexPro) Then
            cConexPro = UFunc.UFunciones.Encriptar(".\SQLExpress|sa|<password>|UltraNET|UltraNET")

            Dim frmConex As New frmConexion
            frmConex.ShowDialog() : frmConex.Dispose() : frmConex = Nothing
        Else
            ' The second test runs only when the first returns "0", so bConexOk needs both
            ' connections to succeed.
            cResult = oConexion.nTestConexion(cConexPro) : If cResult = "0" Then
                cConexMig = UFunc.UFunciones.LeeXML("cadenamig")

                cResult = oConexion.nTestConexion(cConexMig) : If cResult = "0" Then bConexOk = True
            End If
        End If

        ' Close does not leave the method; the rest still runs, which is why the skin step below
        ' checks bConexOk again.
        If Not bConexOk Then Me.Close()
        ' The settings file name ends with the machine name, so each machine can have its own
        ' connection change.
        If IO.File.Exists("Datos.dll.config." & UFunc.UFunciones.ObtieneMachineName) Then oConexion.nLeeCambioConexion()

        Dim aArgum As String() = Environment.GetCommandLineArgs()
        Dim oAlias As Object, oAliasCtl As New cAlias, cAliaPgm As String = ""

        ' A missing argument makes aArgum(1) throw, and the catch leaves the alias empty.
        Try
            If aArgum(1).Length > 0 Then
                cAliaPgm = aArgum(1)

                ' The alias is exactly the 11 characters after "ALIAS:". A trimmed argument
                ' shorter than 17 characters throws and leaves it empty. For example, "ALIAS:"
                ' followed by 11 characters gives those 11 characters.
                If cAliaPgm.Trim.Substring(0, 6) = "ALIAS:" Then cAliaPgm = cAliaPgm.Trim.Substring(6, 11)
            End If
        Catch ex As Exception : cAliaPgm = ""
        End Try

        If cAliaPgm.Trim.Length > 0 Then
            oAlias = oAliasCtl.nGet(cAliaPgm)

            ' An empty Codigo means no alias was found, and the connection is left as it was.
            If oAlias.Codigo.Trim.Length > 0 Then
                If oAlias.Conexion.Trim.Length > 0 Then
                    oConexion.nSobreEscribeConn(oAlias.Conexion)

                    ' bProcAuto is set only when the alias carries its own connection string.
                    bProcAuto = True
                Else
                    MsgBox("Falta Cadena de Conexión!!!")
                End If
            End If
        End If

        If bConexOk Then Me.CargaSkin()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Applies the skin through Funciones.CambiaSkins. In this form it is called only after both
    ''' connection tests succeed.
    ''' </summary>
    Public Sub CargaSkin()

        Dim cSkinNom As String = String.Empty

        Funciones.CambiaSkins(cSkinNom)

    End Sub


End Class
