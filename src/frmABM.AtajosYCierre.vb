' Grid shortcut keys dispatch to the add, modify, delete and print actions, gated by the form's
' editability flags, and they also toggle column fitting and clear filters. Closing is refused
' while page 2 or 3 is visible; otherwise, for flagged modal forms, it updates shared modal
' counters and sizes, and in every case it refreshes the form state. Helpers add Next and Previous
' buttons to those two pages and append key values to display text in a table. A saved view is
' applied once, but only when view redefinition is enabled, and a standalone helper multiplies
' matrices.
Partial Public Class frmABM

    Public Overridable Sub ShortCutsAbm_General(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        Dim gvDatos As Object = GridView1
        ' With no selected rows this array is empty, so the dtRows(0) checks below throw and the
        ' empty Catch blocks make Enter, Delete and P do nothing.
        Dim dtRows(gvDatos.SelectedRowsCount - 1) As DataRow
        For i As Integer = 0 To gvDatos.SelectedRowsCount - 1
            dtRows(i) = gvDatos.GetDataRow(gvDatos.GetSelectedRows(i))
        Next
        ' Only Enter, F12 and P require Control; Insert, Delete and F7 pass with any modifiers,
        ' and F7 is checked for modifiers again below.
        If (e.KeyCode = Keys.Enter AndAlso e.Modifiers = Keys.Control) Or e.KeyCode = Keys.Insert Or e.KeyCode = Keys.Delete Or e.KeyCode = Keys.F7 Or (e.KeyCode = Keys.F12 AndAlso e.Modifiers = Keys.Control) Or (e.KeyCode = Keys.P AndAlso e.Modifiers = Keys.Control) Then
            If bFichaEditable = True Then
                Select Case e.KeyCode
                    Case Keys.Insert
                        If bINSERTEditable = True Then
                            Call AgregarRegistro(Me, EventArgs.Empty)
                        End If
                    Case Keys.Enter
                        If bUPDATEEditable = True Then
                            Try
                                If Not dtRows(0) Is Nothing Then
                                    If gDatos.Views(0).RowCount > 0 Then
                                        Call ModificarRegistro(Me, EventArgs.Empty)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    Case Keys.Delete
                        If bDELETEEditable = True Then
                            Try
                                If Not dtRows(0) Is Nothing Then
                                    If gDatos.Views(0).RowCount > 0 Then
                                        Call EliminarRegistro(Me, EventArgs.Empty)
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        End If
                    ' Printing is gated only by bFichaEditable, with no per-action flag like the
                    ' other cases.
                    Case Keys.P
                        Try
                            If Not dtRows(0) Is Nothing Then
                                If gDatos.Views(0).RowCount > 0 Then
                                    Call ImprimirFormulario(Me, EventArgs.Empty)
                                End If
                            End If
                        Catch ex As Exception

                        End Try
                End Select
            End If
            ' Runs even when bFichaEditable is False; reaching here with F12 means Control was
            ' held, and each press flips bAjustaGrilla before the columns are refitted.
            If e.KeyCode = Keys.F12 Then
                If bAjustaGrilla = True Then
                    bAjustaGrilla = False
                Else
                    bAjustaGrilla = True
                End If
                Call AjustarColumnasGrilla()
            ElseIf e.KeyCode = Keys.F7 Then
                If e.Modifiers = Keys.None Then
                    Call LimpiaFiltros()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each m3(i,j) sums m1(i,w)*m2(w,j) over the columns of m1, so m2 needs at least that many
    ''' rows. Example: [1,2] times the column [3;4] gives a 1x1 result of 1*3+2*4 = 11.
    ''' </summary>
    Private Shared Function MatrixMultiplicacion(m1 As Double(,), m2 As Double(,)) As Double(,)
        Dim m3 = New Double(m1.GetLength(0) - 1, m2.GetLength(1) - 1) {}

        For i As Integer = 0 To m1.GetLength(0) - 1
            For j As Integer = 0 To m2.GetLength(1) - 1

                For w As Integer = 0 To m1.GetLength(1) - 1
                    m3(i, j) += m1(i, w) * m2(w, j)
                Next
            Next
        Next
        Return m3
    End Function


    Public Overridable Sub CierraForm(sender As Object, e As FormClosingEventArgs)
        ' A visible page 2 or 3 means a record is being added or modified, so the close is refused
        ' until the user saves or cancels.
        If xPage2.PageVisible = True Or xPage3.PageVisible = True Then
            Dim vdlgMsg As Object = New frmMensaje
            vdlgMsg.AgregarTitulo("Atención")
            vdlgMsg.AgregarBoton("Continuar")
            Dim vctrOpcion As String = "Hay una FICHA ACTIVA (Alta/Modificacion)"
            vctrOpcion = vctrOpcion & vbNewLine & "No es posible SALIR sin GUARDAR"
            vctrOpcion = vctrOpcion & vbNewLine & "o CANCELAR los cambios."
            vdlgMsg.AgregarMensaje(vctrOpcion)
            vdlgMsg.Mostrar()
            e.Cancel = True
        End If

        ' Only for a modal form flagged bFormuModal that really closes. This lowers the shared modal
        ' count by one and adds this form's nW and nH to the shared start size.
        If oFormActual.Modal = True And e.Cancel = False Then
            If bFormuModal Then
                nNroModal = nNroModal - 1
                nIniW = nIniW + nW
                nIniH = nIniH + nH
            End If
        End If
        ' Called whether or not the close was cancelled above.
        Call ActualizaEstadoForm(False)
    End Sub
    Public Overridable Sub GetParamsForm(ByVal sender As Object, ByVal e As Object)
        Dim sNombreForm As String
        ' sender is late-bound, so a sender without a name member fails at run time.
        sNombreForm = sender.name
    End Sub

    Private Sub DesObjetizar(ByRef dtaLocal As DataTable)
        For iRow As Integer = 0 To dtaLocal.Rows.Count - 1
            Try
                ' Appends the key in column 0 to the trimmed text in column 1, for example ("7",
                ' "Caja ") becomes "Caja   (7)". The table is changed in place.
                dtaLocal.Rows(iRow).Item(1) = dtaLocal.Rows(iRow).Item(1).ToString.Trim & "   (" & dtaLocal.Rows(iRow).Item(0).ToString & ")"
            Catch ex As Exception
                ' If writing column 1 fails, column 2 gets both leading columns instead, for
                ' example "(7-3)".
                dtaLocal.Rows(iRow).Item(2) = dtaLocal.Rows(iRow).Item(2).ToString.Trim & "   (" & dtaLocal.Rows(iRow).Item(0).ToString & "-" & dtaLocal.Rows(iRow).Item(1).ToString & ")"
            End Try
        Next

    End Sub
    Private Sub AgregaBotonesPagina()
        Dim NuevoBoton As New DevExpress.XtraEditors.SimpleButton
        With NuevoBoton
            ' Both buttons copy butAceptar's size and anchor and sit 100 pixels to its left, each
            ' on its own page.
            .Left = butAceptar.Left - 100
            .Top = butAceptar.Top
            .Width = butAceptar.Width
            .Height = butAceptar.Height
            .Name = "butSiguiente2"
            .Text = "Siguiente->"
            .Anchor = butAceptar.Anchor
        End With
        xPage2.Controls.Add(NuevoBoton)
        ' A fresh instance is needed, because adding the same control to xPage3 would move it off
        ' xPage2.
        NuevoBoton = New DevExpress.XtraEditors.SimpleButton
        With NuevoBoton
            .Left = butAceptar.Left - 100
            .Top = butAceptar.Top
            .Width = butAceptar.Width
            .Height = butAceptar.Height
            .Name = "butAnterior3"
            .Text = "<-Anterior"
            .Anchor = butAceptar.Anchor
        End With
        xPage3.Controls.Add(NuevoBoton)
    End Sub

    ''' <summary>
    ''' Empty hooks that derived forms may override.
    ''' </summary>
    Public Overridable Sub FormOnKey(sender As Object, e As EventArgs)

    End Sub
    Public Overridable Sub FormOffKey(sender As Object, e As EventArgs)

    End Sub
    Private Sub InitializaVistas()
        ' With view redefinition off, the views button is only disabled and no view is loaded.
        If bRedefineVistas = False Then
            oFormActual.butOpcionVistas.Enabled = False
        Else
            Dim bEsVistaFicha As Boolean = False
            ' bInicializaVistas ensures the saved view is looked up and applied only once per form
            ' instance.
            If bInicializaVistas = False Then
                bInicializaVistas = True
                nIdVistaForm = ObtieneValorLlaveForm(oFormActual.Name, sFormNAME, "", Me.nFORMEmp, 0, 0)
                Dim sCodigoVista As String = "0"
                Dim loVistaFicha As Object
                loVistaFicha = fxVistaFicha()
                ' sCodigoVista is always "0" here, so only a nonzero view Id decides whether the
                ' saved view is applied.
                If sCodigoVista = "0" And loVistaFicha.Id <> 0 Then
                    Call AplicaVistaGuardada(loVistaFicha.Id, bEsVistaFicha, loVistaFicha.IdForm)
                    ' bEsVistaFicha can only be True here if AplicaVistaGuardada set it. The same view is
                    ' then loaded again with it False.
                    If bEsVistaFicha = True Then
                        bEsVistaFicha = False
                        Call AplicaVistaGuardada(loVistaFicha.Id, bEsVistaFicha, loVistaFicha.IdForm)
                    End If
                End If
            End If
        End If
    End Sub
End Class
