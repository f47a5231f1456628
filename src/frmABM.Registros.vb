' Runs a list-and-edit record form: a list tab shows the grid, and add, modify and delete requests
' set nRequest to 1, 2 or 3 and switch to the data tabs with a matching title. Accept and delete
' outcomes arrive as strings, where "0" means go ahead and any other value is shown as an error.
' Saving, deleting and a confirmed cancel all return to the list tab through ConfiguraInicioForm.
' Required-field checks walk the dtControles rows and reach each control through BuscaControl.
Imports System.ComponentModel

Partial Public Class frmABM

    Public Overridable Sub Combo_Leave(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Members are reached by late binding, so any control type can be passed in without a
        ' cast.
        Dim cCtrl As String = sender.name, obj As Object = Nothing

        Try
            obj = sender
            ' If the sender has no PopupFilterMode property, the exception is swallowed and obj
            ' still refers to the sender.
            obj.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains
        Catch ex As Exception
            Try
                obj = sender
            Catch ex1 As Exception
            End Try
        End Try

        ' Only editable controls get their colors reset; setting a color to Nothing gives
        ' Color.Empty, so the control falls back to its default colors.
        If obj.Properties.ReadOnly = False Then
            obj.BackColor = Nothing
            obj.ForeColor = Nothing
        End If

        ' A Nothing EditValue becomes an empty string, so later reads of EditValue see a string.
        If IsNothing(obj.EditValue) Then
            obj.EditValue = ""
        End If

    End Sub

    ''' <summary>
    ''' After switching pages, focus goes to the first control in that page's Controls order that is
    ''' not one of its navigation buttons.
    ''' </summary>
    Public Overridable Sub Tab_SelChanged(ByVal sender As Object, ByVal e As EventArgs)

        Dim cCtrl As String = sender.name, obj As Object = sender

        If cCtrl = "butSiguiente2" Then
            xTab01.SelectedTabPage = xPage3
            For Each ctrl As Control In xPage3.Controls
                If ctrl.Name <> "butAceptar3" And ctrl.Name <> "butCancelar3" And ctrl.Name <> "butAnterior3" Then
                    ctrl.Focus() : Exit For
                End If
            Next
        End If

        If cCtrl = "butAnterior3" Then
            xTab01.SelectedTabPage = xPage2
            For Each ctrl As Control In xPage2.Controls
                If ctrl.Name <> "butAceptar" And ctrl.Name <> "butCancelar" And ctrl.Name <> "butSiguiente2" Then
                    ctrl.Focus() : Exit For
                End If
            Next
        End If

    End Sub

    Public Overridable Sub ConfiguraInicioForm()

        xPage1.PageVisible = True
        xPage1.Text = "Lista"
        ' Both data pages are hidden, so the list is the only visible tab.
        xPage2.PageVisible = False
        xPage3.PageVisible = False
        lblTitulo.Text = cNomForm

        GridView1.Focus()

    End Sub

    Public Overridable Sub ConfiguraDataForm()

        xPage1.PageVisible = False
        xPage2.PageVisible = True
        xPage2.Text = "Datos"
        ' Page 3 appears only when bPage3 is set.
        If bPage3 Then
            xPage3.PageVisible = True
            xPage3.Text = "Adicionales"
        End If

        ' Only nRequest 1 gets the add title; any other value gets the modify title.
        If nRequest = 1 Then
            lblTitulo.Text = cNomForm & " - AGREGANDO REGISTRO"
        Else
            lblTitulo.Text = cNomForm & " - MODIFICANDO REGISTRO"
        End If

    End Sub

    ''' <summary>
    ''' All rows are checked even after a failure, so focus ends on the last empty required field.
    ''' An exception on a row shows a message box but leaves the result unchanged.
    ''' </summary>
    Public Overridable Function ValidaDatos() As Boolean

        Dim oData As DataRow
        nResponse = 1
        ValidaDatos = True
        sMensajeERROR = ""

        For Each oData In dtControles.Rows
            Try
                Select Case oData("TipoControl")
                    Case "TEXTB"
                        If oData("isreq") = 1 Then
                            With BuscaControl(oData("campo"))
                                ' Text is trimmed in place, so a value of only spaces counts as
                                ' empty and the control keeps the trimmed text.
                                .Text = .Text.Trim
                                ' A field fails when either its text or its EditValue is empty;
                                ' a Nothing EditValue counts as empty.
                                If (.Text.Length = 0 Or Convert.ToString(.EditValue).Length = 0) Then
                                    sMensajeERROR = "Falta Ingresar Datos Obligatorios!." : ValidaDatos = False : .Focus()
                                End If
                            End With
                        End If
                    ' These control types are accepted without any check.
                    Case "CHECK"
                    Case "RADIO"
                    Case "COMBO"
                        If oData("isreq") = 1 Then
                            With BuscaControl(oData("campo"))
                                If (.Text.Length = 0 Or Convert.ToString(.EditValue).Length = 0) Then
                                    sMensajeERROR = "Falta Ingresar Datos Obligatorios!." : ValidaDatos = False : .Focus()
                                End If
                            End With
                        End If
                    Case "MASKE"
                    Case "TBDEC"
                    Case "DATET"
                End Select
            Catch ex As Exception
                Dim sMsg As String
                sMsg = ex.Message
                MessageBox.Show(sMsg, "VALIDADATOS")
            End Try
        Next

    End Function

    Public Overridable Sub CancelarRegistro(ByVal sender As Object, ByVal e As EventArgs)

        ' The confirmation dialog appears only when eGLOEmpresa.CancelaFicha is set. The answer
        ' stays in cRetCancelar for code that reads it later.
        nResponse = 2
        If eGLOEmpresa.CancelaFicha = True Then
            Dim frm As Object = New frmMensaje
            Dim cRet As String = "0"
            frm.AgregarTitulo("Elija una opción")
            frm.AgregarBoton("No")
            frm.AgregarBoton("Si")
            frm.AgregarMensaje("Desea cancelar la edición del registro?")
            cRetCancelar = frm.Mostrar
        Else
            cRetCancelar = "Si"
        End If

        ' Any answer other than "Si" leaves the form on the data tabs.
        If cRetCancelar = "Si" Then
            ConfiguraInicioForm()
        End If
    End Sub

    Public Overridable Sub AgregarRegistro(ByVal sender As Object, ByVal e As EventArgs)

        LimpiaControles()
        ' nRequest must be set before ConfiguraDataForm, which builds the title from it.
        nRequest = 1
        ConfiguraDataForm()
        ConfiguraInicialesControles()
        LlenarControles()

    End Sub

    Public Overridable Sub ModificarRegistro(ByVal sender As Object, ByVal e As EventArgs)

        ' Unlike adding, LlenarControles is not called here.
        LimpiaControles()
        nRequest = 2 'MODIFICAR REGISTRO
        ConfiguraDataForm()
        ConfiguraInicialesControles()

    End Sub

    Private Function CreaMensaje() As Object

        Dim frm As Object = New frmMensaje
        Return frm

    End Function

    Public Overridable Sub EliminarRegistro(ByVal sender As Object, ByVal e As EventArgs)

        LimpiaControles()
        ' This only asks for confirmation and stores the answer in cRetBorrar. Rows are removed
        ' later, in EliminarDatos through BorrarDatos.
        nRequest = 3
        Dim frm As Object = New frmMensaje
        Dim cRet As String = "0"

        frm.AgregarTitulo("Elija una opción")
        frm.AgregarBoton("No")
        frm.AgregarBoton("Si")
        frm.AgregarMensaje("Desea eliminar el registro?")
        cRetBorrar = frm.Mostrar

    End Sub

    Protected Sub Aceptar_Click(ByVal cRetAce As String)

        If cRetAce <> "0" Then
            ShowError(cRetAce)
        Else
            If nRequest = 1 Then
                AgregarR("", "", "", bSelectDual)
            Else
                GuardarDatos()
            End If
            ConfiguraInicioForm()
            ' With bReInsert set, a successful add opens a blank add right after the form returns
            ' to the list.
            If bReInsert And nRequest = 1 Then
                AgregarRegistro(Me, EventArgs.Empty)
            End If
        End If

    End Sub

    Protected Sub EliminarDatos(ByVal cRetData As String)

        If cRetData <> "0" Then
            ShowError(cRetData)
        Else
            BorrarDatos()
            ConfiguraInicioForm()
        End If

    End Sub

    Private Sub BorrarDatos()

        Dim ogrid As Object = GridView1
        ' With no selected rows, the bounds are 0 to -1, which gives an empty array, so nothing is
        ' deleted.
        Dim aryfilas(0 To ogrid.SelectedRowsCount - 1) As DataRow
        For tt As Integer = 0 To ogrid.SelectedRowsCount - 1
            aryfilas(tt) = ogrid.GetDataRow(ogrid.GetSelectedRows(tt))
        Next

        ' All rows are collected before any is deleted, so the deletions cannot shift the
        ' selection indexes still being read.
        For Each rowToDelete As DataRow In aryfilas
            rowToDelete.Delete()
        Next

    End Sub

    Private Sub ShowError(ByVal msg As String)

        MessageBox.Show(msg, "ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Error)

    End Sub

    Public Overridable Sub MuestraMenuExportar(ByVal sender As Object, ByVal e As EventArgs)

        Dim cms As New ContextMenuStrip
        ' Only the item names are set here; no click handlers are attached in this method.
        cms.Items.Add("XLSX").Name = "btnExport_XLSX"
        cms.Items.Add("DOCX").Name = "btnExport_RTF"
        cms.Items.Add("PDF").Name = "btnExport_PDF"
        cms.Items.Add("HTML").Name = "btnExport_HTML"
        cms.Items.Add("CSV").Name = "btnExport_CSV"
        cms.Items.Add("Preview").Name = "btnExport_Preview"

        ' MousePosition is in screen coordinates, which is what Show(Point) expects.
        Dim x As Integer = MousePosition.X, y As Integer = MousePosition.Y

        ' Disposal is posted with BeginInvoke so the menu is not disposed inside its own Closed
        ' handler.
        AddHandler cms.Closed, Sub() BeginInvoke(New MethodInvoker(AddressOf cms.Dispose))
        cms.Show(New Point(x, y))

    End Sub

    Private Overloads Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The title is centered on oFormActual's client width; for example, a width of 800 and a
        ' label width of 200 give Left = 400 - 100 = 300.
        lblTitulo.Left = ((oFormActual.ClientSize.Width) \ 2) - (lblTitulo.Width \ 2)

    End Sub

    ''' <summary>
    ''' AgregarRegistro calls this last, after the controls are set up.
    ''' </summary>
    Private Sub LlenarControles()

    End Sub

    Public Overridable Sub ConfiguraControlesAdicionales()

    End Sub

End Class
