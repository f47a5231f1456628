Imports System.ComponentModel

Partial Public Class frmABM

    Protected Sub LlenarCombo(ByVal ctl As Object,
                          ByVal e As EventArgs,
                          ByVal parametro1 As String,
                          ByVal modulo As String,
                          ByVal codigoCombo As String,
                          ByVal parametro4 As String,
                          ByVal parametro5 As String,
                          ByVal parametro6 As String)
        Dim sender As String = ctl.name
        Dim x As Object = Nothing
        Dim s As DataSet
        Dim ctrl As Object

        ' If setting the filter mode throws, the error is swallowed and x still refers to ctl, so
        ' the fill below runs without that mode.
        Try
            x = ctl
            x.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains
        Catch ex As Exception
            Try
                x = ctl
            Catch exs As Exception
            End Try
        End Try

        ' These checks are separate Ifs, not ElseIf. A control whose name matches none of them
        ' keeps its current data source.
        If sender = "ctacon" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectCtasxProveedor(modulo)
            Dim DtT As DataTable = s.Tables(0)
            ' DtT is the same DataTable object as s.Tables(0), so whatever LlenarConRegVacio
            ' changes in it is what the combo binds to.
            LlenarConRegVacio(DtT)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Descripcion"
            x.Properties.ValueMember = "CtaInterna"
        End If

        If sender = "clieprov" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectCOMBOClieProv("", modulo)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Denominacion"
            x.Properties.ValueMember = "Codigo"
        End If

        ' "combo01" is filled only when codigoCombo is "CLIEPROV-001".
        If codigoCombo = "CLIEPROV-001" Then
            If sender = "combo01" Then
                s = Nothing
                ctrl = New dsCombos
                s = ctrl.nSelectCOMBOClieProv("", modulo)
                x.Properties.DataSource = s.Tables(0)
                x.Properties.DisplayMember = "Denominacion"
                x.Properties.ValueMember = "Codigo"
            End If
        End If

        If sender = "perfiscal" Or sender = "perfiscal1" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectByDesc("PerFiscal", modulo)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "PerFiscal"
            x.Properties.ValueMember = "PerFiscal"
        End If

        If sender = "conceptoajtes" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectByTipo(modulo)
            Dim DtT As DataTable = s.Tables(0)
            LlenarConRegVacio(DtT)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Detalle"
            x.Properties.ValueMember = "Codigo"
        End If

        If sender = "conceptoajinv" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectByTipo(modulo)
            Dim DtT As DataTable = s.Tables(0)
            LlenarConRegVacio(DtT)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Detalle"
            x.Properties.ValueMember = "Codigo"
        End If

        If sender = "idimagen" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectImagen(modulo)
            Dim DtT As DataTable = s.Tables(0)
            LlenarConRegVacio(DtT)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Nombre"
            x.Properties.ValueMember = "Id"
        End If

        If sender = "ptovta" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectPtoVenta(modulo)
            Dim DtT As DataTable = s.Tables(0)
            LlenarConRegVacio(DtT)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Descripcion"
            x.Properties.ValueMember = "PtoVta"
        End If

        ' These names are filled only for the "tarifacue" module; in any other module they are
        ' left as they are.
        If sender = "idcab" Or sender = "idcab159" Then
            If modulo = "tarifacue" Then
                s = Nothing
                ctrl = New dsCombos
                ' Style 103 renders each date as dd/mm/yyyy, so every Fechas value is 21
                ' characters: "dd/mm/yyyy-dd/mm/yyyy".
                s = ctrl.nSelect("Id, convert(varchar(10), DesdeFecha, 103) + '-' + convert(varchar(10), HastaFecha, 103) as Fechas")
                Dim DtT As DataTable = s.Tables(0)
                LlenarConRegVacio(DtT)
                Dim dt As DataTable = s.Tables(0)
                ' The sort key puts the start date's year, month and day first, so the latest
                ' period comes first. CopyToDataTable throws on an empty sequence and returns a new
                ' table, so the combo binds to a copy, not to s.Tables(0).
                Dim sortedDt = (From row In dt Order By Mid(row("Fechas"), 7, 4) & Mid(row("Fechas"), 4, 2) & Mid(row("Fechas"), 1, 2) Descending).CopyToDataTable()
                x.Properties.DataSource = sortedDt

                x.Properties.DisplayMember = "Fechas"
                x.Properties.ValueMember = "Id"
            End If
        End If
        If sender = "climatriz" Then
            s = Nothing
            ctrl = New dsCombos
            s = ctrl.nSelectCOMBOClieProv("", modulo)
            x.Properties.DataSource = s.Tables(0)
            x.Properties.DisplayMember = "Denominacion"
            x.Properties.ValueMember = "Codigo"
        End If
        If sender = "estado" Then

            ' "estado" is filled only for the "diagstcue" module.
            If modulo = "diagstcue" Then
                s = Nothing
                ctrl = New dsCombos
                s = ctrl.nSelectEntidades("", "vTbEstadoDiagST", "Codigo, Detalle", "", "")
                Dim DtT As DataTable = s.Tables(0)
                LlenarConRegVacio(DtT)
                x.Properties.DataSource = s.Tables(0)
                x.Properties.DisplayMember = "Detalle"
                x.Properties.ValueMember = "Codigo"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Focus handler: read-only controls are handed to PintaControl and never get the focus
    ''' color; editable ones are highlighted.
    ''' </summary>
    Public Overridable Sub Combo_Enter(ByVal ctl As Object, ByVal e As EventArgs)

        Dim sender As String = ctl.name
        Dim x As Object = Nothing

        Try
            x = ctl
            x.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains
        Catch ex As Exception
            Try
                x = ctl
            Catch ext As Exception
            End Try
        End Try
        If x.Properties.ReadOnly = True Then
            PintaControl(x)
            Exit Sub
        Else
            x.BackColor = MyGlobal.ColorFocus
        End If
    End Sub
End Class
