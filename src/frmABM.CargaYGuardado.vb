Partial Public Class frmABM

    ' After the form loads: footer, record buttons, columns, selection, skin, saved view and list
    ' page; then the focus handlers of the fields built from the layout rows, the action of its
    ' buttons and the page buttons of AgregaBotonesPagina.
    Public Overridable Sub ConfiguraFormCargado()
        GeneraFooter()
        t9WMs17(GridView1.RowCount)
        AjustarColumnasGrilla()
        ConfigurarMultiSelect()
        AplicarSkinGrilla()
        InitializaVistas()
        ConfiguraInicioForm()
        For Each dr As DataRow In dtControles.Rows
            Dim ctl As Control = BuscaControl(dr("campo"))
            If ctl Is Nothing Then Continue For
            Select Case dr("TipoControl")
                Case "TEXTB"
                    AddHandler ctl.Enter, AddressOf Texto_Enter
                    AddHandler ctl.Enter, AddressOf Texto_GotFocus
                    AddHandler ctl.Leave, AddressOf Texto_Leave
                Case "CHECK", "DATET"
                    AddHandler ctl.Enter, AddressOf CheckFecha_Enter
                    AddHandler ctl.Leave, AddressOf CheckFecha_Leave
                Case "COMBO"
                    AddHandler ctl.Enter, AddressOf Combo_Enter
                    AddHandler ctl.Leave, AddressOf Combo_Leave
                Case "BUTON"
                    AddHandler ctl.Click, AddressOf AccionEvento
            End Select
        Next
        For Each cBoton In {"butSiguiente2", "butAnterior3"}
            Dim b As Control = BuscaControl(cBoton)
            If b IsNot Nothing Then AddHandler b.Click, AddressOf Tab_SelChanged
        Next
    End Sub

    ' Loads the list with the screen's grid query; the filter arguments are for screens with their
    ' own query.
    Public Overridable Sub CargarGrilla(ByVal cFiltro1 As String, ByVal cFiltro2 As String, ByVal cFiltro3 As String, ByVal bDual As Boolean)
        If sQueryGrilla.Length > 0 Then gDatos.DataSource = LANNOVIA_CONEX.Consulta(sQueryGrilla)
        t9WMs17(GridView1.RowCount)
    End Sub

    ' F5 and the refresh button: reloads the list, or the record being modified.
    Public Overridable Sub RefrescarDatos(ByVal sender As Object, ByVal e As EventArgs)
        If xPage1.PageVisible Then
            CargarGrilla("", "", "", bSelectDual)
        Else
            ConsultaSegunRequest("", "", "", bSelectDual)
        End If
    End Sub

    ' Accept: a record that passes ValidaDatos is saved, otherwise the reason is shown.
    Public Overridable Sub AceptarRegistro(ByVal sender As Object, ByVal e As EventArgs)
        Aceptar_Click(If(ValidaDatos(), "0", sMensajeERROR))
    End Sub

    ' Data pages for the request now set: key fields are locked only while modifying, and a modified
    ' record shows its own values.
    Public Overridable Sub ConfiguraInicialesControles()
        For Each dr As DataRow In dtControles.Select("isclave = 1 AND isreadonly <> 1")
            Dim ctl = BuscaControl(dr("campo"))
            If EsCampo(dr) AndAlso ctl IsNot Nothing Then ctl.Properties.ReadOnly = (nRequest = 2) : PintaControl(ctl)
        Next
        ConsultaSegunRequest("", "", "", bSelectDual)
    End Sub

    ' While modifying, the data pages show the record focused in the list.
    Public Overridable Sub ConsultaSegunRequest(ByVal cFiltro1 As String, ByVal cFiltro2 As String, ByVal cFiltro3 As String, ByVal bDual As Boolean)
        Dim oFila = Funciones.DevuelveFila(gDatos)
        If nRequest <> 2 OrElse oFila Is Nothing Then Exit Sub
        For Each dr As DataRow In dtControles.Rows
            Dim ctl = BuscaControl(dr("campo"))
            If EsCampo(dr) AndAlso ctl IsNot Nothing AndAlso oFila.Row.Table.Columns.Contains(dr("campo")) Then ctl.EditValue = oFila(dr("campo"))
        Next
    End Sub

    ' Whether a layout row is a field of the record (an editor on the data pages).
    Private Function EsCampo(ByVal dr As DataRow) As Boolean
        Return {"TEXTB", "CHECK", "DATET", "COMBO"}.Contains(dr("TipoControl").ToString) AndAlso CInt(dr("page")) > 1
    End Function

    ' Fields of the record with the editors' values; an empty value is stored as NULL.
    Private Function CamposFicha() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        For Each dr As DataRow In dtControles.Rows
            If Not EsCampo(dr) Then Continue For
            Dim v = BuscaControl(dr("campo")).EditValue
            d(dr("campo").ToString) = If(v Is Nothing OrElse v.ToString = "", DBNull.Value, v)
        Next
        Return d
    End Function

    ' Inserts the record of the data pages into the screen's table and reloads the list.
    Public Overridable Sub AgregarR(ByVal cFiltro1 As String, ByVal cFiltro2 As String, ByVal cFiltro3 As String, ByVal bDual As Boolean)
        Dim d = CamposFicha()
        LANNOVIA_CONEX.Ejecuta("INSERT INTO " & New dsFormulario().nTablaABM(nFORMNro) & " (" & String.Join(", ", d.Keys) & ") VALUES (" &
                               String.Join(", ", d.Keys.Select(Function(k, i) "@p" & i)) & ")", d.Values.ToArray)
        CargarGrilla(cFiltro1, cFiltro2, cFiltro3, bDual)
    End Sub

    ' Saves the data pages over the record focused in the list, found by its key fields.
    Public Overridable Sub GuardarDatos()
        Dim d = CamposFicha()
        Dim oFila = Funciones.DevuelveFila(gDatos)
        Dim valores = d.Values.ToList
        Dim cClave As New List(Of String)
        For Each dr As DataRow In dtControles.Select("isclave = 1")
            cClave.Add(dr("campo") & " = @p" & valores.Count)
            valores.Add(oFila(dr("campo")))
        Next
        LANNOVIA_CONEX.Ejecuta("UPDATE " & New dsFormulario().nTablaABM(nFORMNro) & " SET " & String.Join(", ", d.Keys.Select(Function(k, i) k & " = @p" & i)) &
                               " WHERE " & String.Join(" AND ", cClave), valores.ToArray)
        CargarGrilla("", "", "", bSelectDual)
    End Sub

    ' Record count of the list, shown under it.
    Public Overridable Sub HMostrarNumRegistro(ByVal nRegistros As Integer)
        lblRegistros.Text = "Registros: " & nRegistros
    End Sub

    ' F7: shows every row of the list again.
    Public Overridable Sub LimpiaFiltros()
        Dim dt = TryCast(gDatos.DataSource, DataTable)
        If dt IsNot Nothing Then dt.DefaultView.RowFilter = ""
    End Sub

    ' Ctrl+P and the print button: print preview of the form as it shows.
    Public Overridable Sub ImprimirFormulario(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Using bmp As New Bitmap(Width, Height), doc As New System.Drawing.Printing.PrintDocument, dlg As New PrintPreviewDialog With {.Document = doc}
                DrawToBitmap(bmp, New Rectangle(0, 0, Width, Height))
                AddHandler doc.PrintPage, Sub(s, a) a.Graphics.DrawImage(bmp, a.MarginBounds.Location)
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ShowError(ex.Message)
        End Try
    End Sub

    ' On closing, the list's field selector goes with the form.
    Public Overridable Sub ActualizaEstadoForm(ByVal bActivo As Boolean)
        If Not bActivo AndAlso bSelector Then
            GridView1.HideCustomization()
            bSelector = False
        End If
    End Sub

    ' Action of the buttons built from the layout rows, for the screens to give.
    Public Overridable Sub AccionBoton()
    End Sub

    ' Saved grid view of this form for the connected user: fxVistaFicha finds it (Id 0 when none was
    ' saved), fxVistaFichaCrear makes it when missing so a view can be saved.
    Private Function fxVistaFicha() As Object
        Return New dsVistas().nObtieneCabecera(nIdVistaForm, MyGlobal.UserConnected, False)
    End Function

    Private Function fxVistaFichaCrear() As Object
        Return New dsVistas().nObtieneCabecera(nIdVistaForm, MyGlobal.UserConnected, True)
    End Function
End Class
