' Builds the grid footer summaries and sets which action buttons on the form are enabled.
' GeneraFooter adds a row count on column 1, then a sum or count for each entry in eTotGRIDLista.
' t9WMs17 enables the row buttons from nId and the current row of gDatos, then narrows them by
' MyGlobal.Licencia and the per-operation flags.
Partial Public Class frmABM

    Public Overridable Sub GeneraFooter()
        ' Clearing bGeneraFooter after the count is added keeps later calls from adding it again.
        If bGeneraFooter AndAlso bTotGrid Then
            Try
                GridView1.Columns(1).Summary.Add(DevExpress.Data.SummaryItemType.Count, "", "Filas: {0}")
                GridView1.OptionsView.ShowFooter = True
                bGeneraFooter = False
            Catch ex As Exception
                ' The flag stays set so a later call retries the count, and the loop below still
                ' runs.
                bGeneraFooter = True
            End Try
            ' Each total has its own Try, so a bad column or mask skips only that total.
            For Each oTotal As TotalGrilla In eTotGRIDLista
                Try
                    ' TipoTotal eTotGridSUM adds a sum and eTotGridCOUNT a count; other values add
                    ' nothing but still turn the footer on.
                    Select Case oTotal.TipoTotal
                        Case eTotGridSUM
                            GridView1.Columns(oTotal.Columna).Summary.Add(DevExpress.Data.SummaryItemType.Sum, "", oTotal.Mascara)
                        Case eTotGridCOUNT
                            GridView1.Columns(oTotal.Columna).Summary.Add(DevExpress.Data.SummaryItemType.Count, "", oTotal.Mascara)
                    End Select
                    If GridView1.OptionsView.ShowFooter = False Then
                        GridView1.OptionsView.ShowFooter = True
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    Private Sub t9WMs17(ByVal nId As Long)
        Dim oFila As DataRowView
        Try
            oFila = Funciones.DevuelveFila(gDatos)
            ' A zero id or no current row disables the five row buttons, and the Catch does the
            ' same.
            If nId = 0 Or oFila Is Nothing Then
                butEditar.Enabled = False
                butBorrar.Enabled = False
                butExportar.Enabled = False
                butRefrescar.Enabled = False
                butImprimir.Enabled = False
            Else
                butEditar.Enabled = True
                butBorrar.Enabled = True
                butExportar.Enabled = True
                butRefrescar.Enabled = True
                butImprimir.Enabled = True
            End If
        Catch ex As Exception
            butEditar.Enabled = False
            butBorrar.Enabled = False
            butExportar.Enabled = False
            butRefrescar.Enabled = False
            butImprimir.Enabled = False
        End Try
        ' Licencia can only clear these flags, never set them, so a False flag stays False.
        If bINSERTEditable Then
            bINSERTEditable = CBool(MyGlobal.Licencia)
        End If
        If bDELETEEditable Then
            bDELETEEditable = CBool(MyGlobal.Licencia)
        End If
        If butAceptar.Enabled = True Then
            butAceptar.Enabled = MyGlobal.Licencia
        End If
        butAceptar3.Enabled = butAceptar.Enabled
        ' Add, edit and delete all go off when the record is not editable. Otherwise add is turned
        ' on, and edit and delete keep their earlier state unless their own flag is False.
        If Not bFichaEditable Then
            butAgregar.Enabled = False
            butEditar.Enabled = False
            butBorrar.Enabled = False
        Else
            butAgregar.Enabled = True
            If Not bINSERTEditable Then
                butAgregar.Enabled = False
            End If
            If Not bUPDATEEditable Then
                butEditar.Enabled = False
            End If
            If Not bDELETEEditable Then
                butBorrar.Enabled = False
            End If
        End If
    End Sub

End Class
