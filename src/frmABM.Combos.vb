' Binds lookup combo editors on the ABM form to query results and sets how they look when they get
' the focus. LlenarCombo picks a dsCombos query from the control's name, and for some names also
' from modulo or codigoCombo. It then binds the first table of the returned DataSet and sets which
' column is shown and which is stored. Several branches first pass that table to
' LlenarConRegVacio. Combo_Enter runs on focus. Both methods reach the editor through late binding
' on Object, so ctl must expose name and Properties at run time.
Imports System.ComponentModel

Partial Public Class frmABM

    ''' <summary>
    ''' Each If below is tested on its own, with no ElseIf, so a name that matches no branch leaves
    ''' the combo unbound. parametro1, parametro4, parametro5, parametro6 and e are not read in this
    ''' method.
    ''' </summary>
    Protected Sub LlenarCombo(ByVal ctl As Object,
                          ByVal e As EventArgs,
                          ByVal parametro1 As String,
                          ByVal modulo As String,
                          ByVal codigoCombo As String,
                          ByVal parametro4 As String,
                          ByVal parametro5 As String,
                          ByVal parametro6 As String)
        ' ctl.name is resolved by late binding; this line is outside any Try, so a control without
        ' a name member throws before anything is filled.
        Dim cNombre As String = ctl.name
        Dim oCombo As Object = Nothing
        Dim ds As DataSet
        Dim oCombos As Object

        ' If setting the filter mode throws, the error is swallowed and oCombo still refers to ctl,
        ' so the fill below runs without that mode.
        Try
            oCombo = ctl
            oCombo.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains
        Catch ex As Exception
            Try
                oCombo = ctl
            Catch exs As Exception
            End Try
        End Try

        ' Each branch creates its own dsCombos instance and passes modulo through to the query, so
        ' no query object is shared between branches or calls.
        If cNombre = "ctacon" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectCtasxProveedor(modulo)
            Dim DtT As DataTable = ds.Tables(0)
            ' DtT is the same DataTable object as ds.Tables(0), so whatever LlenarConRegVacio
            ' changes in it is what the combo binds to.
            LlenarConRegVacio(DtT)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Descripcion"
            oCombo.Properties.ValueMember = "CtaInterna"
        End If

        If cNombre = "clieprov" Then
            ds = Nothing
            oCombos = New dsCombos
            ' No LlenarConRegVacio call here, so this list is bound exactly as the query returns
            ' it.
            ds = oCombos.nSelectCOMBOClieProv("", modulo)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Denominacion"
            oCombo.Properties.ValueMember = "Codigo"
        End If

        ' Unlike the other branches, this one also depends on codigoCombo: combo01 gets the same
        ' list and columns as clieprov only when the combo code is CLIEPROV-001.
        If codigoCombo = "CLIEPROV-001" Then
            If cNombre = "combo01" Then
                ds = Nothing
                oCombos = New dsCombos
                ds = oCombos.nSelectCOMBOClieProv("", modulo)
                oCombo.Properties.DataSource = ds.Tables(0)
                oCombo.Properties.DisplayMember = "Denominacion"
                oCombo.Properties.ValueMember = "Codigo"
            End If
        End If

        ' Display and value use the same PerFiscal column, so the stored value is the shown text.
        If cNombre = "perfiscal" Or cNombre = "perfiscal1" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectByDesc("PerFiscal", modulo)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "PerFiscal"
            oCombo.Properties.ValueMember = "PerFiscal"
        End If

        If cNombre = "conceptoajtes" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectByTipo(modulo)
            Dim DtT As DataTable = ds.Tables(0)
            LlenarConRegVacio(DtT)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Detalle"
            oCombo.Properties.ValueMember = "Codigo"
        End If

        ' Same query and columns as conceptoajtes; the two names differ only in the control they
        ' fill.
        If cNombre = "conceptoajinv" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectByTipo(modulo)
            Dim DtT As DataTable = ds.Tables(0)
            LlenarConRegVacio(DtT)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Detalle"
            oCombo.Properties.ValueMember = "Codigo"
        End If

        If cNombre = "idimagen" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectImagen(modulo)
            Dim DtT As DataTable = ds.Tables(0)
            LlenarConRegVacio(DtT)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Nombre"
            oCombo.Properties.ValueMember = "Id"
        End If

        If cNombre = "ptovta" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectPtoVenta(modulo)
            Dim DtT As DataTable = ds.Tables(0)
            LlenarConRegVacio(DtT)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Descripcion"
            oCombo.Properties.ValueMember = "PtoVta"
        End If

        ' These names are filled only when modulo is tarifacue; for any other module they stay
        ' unbound.
        If cNombre = "idcab" Or cNombre = "idcab159" Then
            If modulo = "tarifacue" Then
                ds = Nothing
                oCombos = New dsCombos
                ' Fechas is two dates in SQL Server style 103 (dd/mm/yyyy), joined by a dash.
                ' Characters 1 to 10 therefore hold the start date.
                ds = oCombos.nSelect("Id, convert(varchar(10), DesdeFecha, 103) + '-' + convert(varchar(10), HastaFecha, 103) as Fechas")
                Dim DtT As DataTable = ds.Tables(0)
                LlenarConRegVacio(DtT)
                Dim dt As DataTable = ds.Tables(0)
                ' The sort key puts the start date's year, month and day first, so the latest
                ' period comes first. CopyToDataTable throws on an empty sequence and returns a new
                ' table, so the combo binds to a copy, not to ds.Tables(0).
                Dim sortedDt = (From row In dt Order By Mid(row("Fechas"), 7, 4) & Mid(row("Fechas"), 4, 2) & Mid(row("Fechas"), 1, 2) Descending).CopyToDataTable()
                oCombo.Properties.DataSource = sortedDt

                oCombo.Properties.DisplayMember = "Fechas"
                oCombo.Properties.ValueMember = "Id"
            End If
        End If
        If cNombre = "climatriz" Then
            ds = Nothing
            oCombos = New dsCombos
            ds = oCombos.nSelectCOMBOClieProv("", modulo)
            oCombo.Properties.DataSource = ds.Tables(0)
            oCombo.Properties.DisplayMember = "Denominacion"
            oCombo.Properties.ValueMember = "Codigo"
        End If
        If cNombre = "estado" Then

            ' estado is filled only for the diagstcue module, with Codigo and Detalle taken from
            ' vTbEstadoDiagST.
            If modulo = "diagstcue" Then
                ds = Nothing
                oCombos = New dsCombos
                ds = oCombos.nSelectEntidades("", "vTbEstadoDiagST", "Codigo, Detalle", "", "")
                Dim DtT As DataTable = ds.Tables(0)
                LlenarConRegVacio(DtT)
                oCombo.Properties.DataSource = ds.Tables(0)
                oCombo.Properties.DisplayMember = "Detalle"
                oCombo.Properties.ValueMember = "Codigo"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus handler: read-only controls are handed to PintaControl and never get the focus
    ''' color; editable ones are highlighted.
    ''' </summary>
    Public Overridable Sub Combo_Enter(ByVal ctl As Object, ByVal e As EventArgs)

        Dim oCombo As Object = Nothing

        ' Same filter-mode attempt as in LlenarCombo; if it fails, the error is ignored and oCombo
        ' still refers to ctl.
        Try
            oCombo = ctl
            oCombo.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains
        Catch ex As Exception
            Try
                oCombo = ctl
            Catch ext As Exception
            End Try
        End Try
        ' ReadOnly is read outside the Try, so a control without Properties.ReadOnly throws here.
        ' Exit Sub ensures that a read-only control never receives MyGlobal.ColorFocus.
        If oCombo.Properties.ReadOnly = True Then
            PintaControl(oCombo)
            Exit Sub
        Else
            oCombo.BackColor = MyGlobal.ColorFocus
        End If
    End Sub
End Class
