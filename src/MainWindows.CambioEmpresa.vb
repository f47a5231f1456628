' Toolbar handlers for the main window. Most buttons set a wait cursor, open a child form and
' restore the cursor. The company-switch button runs only when no child windows are open and
' parameter 30's V01 is "1". It shows a login dialog, marks the chosen environment as selected,
' and then calls AplicaCambioEmpresa. That method writes the environment's Base1 and Base2 into
' this machine's own copy of the encrypted MySetBase setting and then reloads the connections.
Imports System.IO

Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form


#Region "TOOLBAR"
    Private Sub ToolBarButton1_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ToolBarButton2_Click(ByVal sender As Object, ByVal e As Object)


        Dim oParam30 As Object
        oParam30 = Funciones.GLOParam(30)

        Dim eEntornoActual As Object
        Dim eReteConn As Object
        Dim _eClsSql As New cEntornos

        Dim nRow = 0
        Dim nAux = "0"

        ' VB's And evaluates both sides, so oParam30 must be non-Nothing even when child windows
        ' are open.
        If MdiChildren.Count = 0 And oParam30.V01 = "1" Then
            nRow = _eClsSql.nCountTotalFilas
            ' With a single environment row there is nothing to switch to, so the dialog is never
            ' shown.
            If nRow > 1 Then

                eEntornoActual = _eClsSql.nGetByIdSeleccionado(MyGlobal.MachineNAME)
                Dim eCnLogin = New eCnLogin
                If eCnLogin.bAcceso = True Then
                    eCnLogin.ShowDialog()
                    Try
                        eReteConn = eCnLogin.eReteConn
                        ' An Id of 0 or less means nothing was chosen. The same Id as the current
                        ' environment means no change, so nothing is saved or reloaded.
                        If eReteConn.Id > 0 And eEntornoActual.Id <> eReteConn.Id Then
                            eReteConn.Seleccionado = True
                            nAux = _eClsSql.nMod(eReteConn, 999, 0, True)
                            ' The message appears before the settings are rewritten; a rewrite that
                            ' fails then shows its error as well.
                            MessageBox.Show("Cambia CUIT a " + eReteConn.Detalle, "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            AplicaCambioEmpresa(eReteConn)
                        End If

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Else
                    eCnLogin = Nothing
                End If

            End If
        End If
    End Sub

    Private Sub AplicaCambioEmpresa(eEntorno)
        Dim sSoucre1 = ""
        Dim miConfig = ""
        Dim eConex As New System.Configuration.ExeConfigurationFileMap
        Dim cDirectorio = Directory.GetCurrentDirectory()
        eConex.ExeConfigFilename = cDirectorio & "\Datos.dll.config"
        ' The suffix gives each machine its own file, for example "...\Datos.dll.config.PC01" on a
        ' machine named PC01.
        Dim FFConfigFilename As String = eConex.ExeConfigFilename + "." + UFunc.UFunciones.ObtieneMachineName
        If File.Exists(FFConfigFilename) = False Then
            Dim eConfig = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(eConex, System.Configuration.ConfigurationUserLevel.None)
            Dim eFile = eConfig.AppSettings
            sSoucre1 = eFile.Settings.Item("MySetBase").Value
            sSoucre1 = UFunc.UFunciones.Desencriptar(sSoucre1)
            Dim sCarp As String() = sSoucre1.Split(New Char() {"|"c})
            ' Only fields 0–4 are carried over; any further fields are dropped.
            miConfig = UFunc.UFunciones.Encriptar(sCarp(0) & "|" & sCarp(1) & "|" & sCarp(2) & "|" & sCarp(3) & "|" & sCarp(4))
            eConex.ExeConfigFilename = FFConfigFilename
            Dim eConfig1 = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(eConex, System.Configuration.ConfigurationUserLevel.None)
            Dim eFile1 = eConfig1.AppSettings
            eFile1.Settings.Add("MySetBase", miConfig)
            eConfig1.Save()
        End If

        ' Whether just created or already present, the per-machine file is the one that is edited.
        eConex.ExeConfigFilename = FFConfigFilename
        Dim eConfig2 = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(eConex, System.Configuration.ConfigurationUserLevel.None)
        Dim eFile2 = eConfig2.AppSettings
        Try
            sSoucre1 = eFile2.Settings.Item("MySetBase").Value
            sSoucre1 = UFunc.UFunciones.Desencriptar(sSoucre1)

            Dim sCarp As String() = sSoucre1.Split(New Char() {"|"c})
            ' Fields 0–2 are kept, so "a|b|c|x|y" becomes "a|b|c|Base1|Base2" before it is
            ' re-encrypted.
            sCarp(3) = eEntorno.Base1
            sCarp(4) = eEntorno.Base2

            miConfig = UFunc.UFunciones.Encriptar(sCarp(0) & "|" & sCarp(1) & "|" & sCarp(2) & "|" & sCarp(3) & "|" & sCarp(4))
            eFile2.Settings.Item("MySetBase").Value = miConfig
            eConfig2.Save()

            ' These reload calls run only after Save succeeds, because they are in the same Try.
            Dim nLeeCambioConexion = New LANNOVIA_CONEX
            nLeeCambioConexion.nLeeCambioConexion()
            Leer_CONEXIONES()
            _eClsSql_Open()
            AplicaEdicion(MyGlobal.Version)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as ToolBarButton1_Click.
    ''' </summary>
    Private Sub tEspecies_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default


    End Sub

    Private Sub tClientes_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btProductos_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btArticulos_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same pattern as the handlers above.
    ''' </summary>
    Private Sub btProveedores_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim bd As New Object
        OpenChildForm(bd, bd.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub



#End Region

End Class
