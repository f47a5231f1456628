' Resets the form's data-entry controls and handles a few grid and button events. LimpiaControles
' walks the rows of dtControles and finds each control by its "campo" name through BuscaControl.
' It clears the control, then decides from nRequest and the row's "isclave" and "isreadonly" flags
' whether it stays editable. Every time it changes a control's ReadOnly flag it calls
' PintaControl, so colors and tab order follow that flag. The event handlers only set nResponse,
' refresh the record count or rerun ConsultaSegunRequest, using fields shared with the rest of the
' class.
Partial Public Class frmABM
#Region " Variables Miembro "
#End Region
#Region " Metodos "
    ''' <summary>
    ''' Puts every listed control on a page above 1 back into a blank, editable state, then locks it
    ''' again where the row's flags say so. Controls are reached through late binding, so a control
    ''' that lacks one of the members used raises an error, which is caught below.
    ''' </summary>
    Private Sub LimpiaControles()
        Dim dr As DataRow
        ' Tracks whether focus has been given yet, so only the first TEXTB, CHECK or COMBO control
        ' reached in table order gets it. DATET controls never take focus.
        Dim bPrimero As Boolean = True
        Dim iPage As Integer = 0
        For Each dr In dtControles.Rows
            Try
                ' A missing or non-numeric page value counts as 0, and the row is skipped.
                iPage = dr("page")
            Catch ex As Exception
                iPage = 0
            End Try
            If iPage > 1 Then
                Try
                    Select Case dr("TipoControl")
                        Case "TEXTB"
                            Dim ctl As Object = BuscaControl(dr("campo"))
                            With ctl
                                .Enabled = True
                                .Properties.ReadOnly = False
                                Me.PintaControl(ctl)
                                .EditValue = ""
                                If bPrimero Then
                                    bPrimero = False
                                    .Focus()
                                End If
                                ' In mode 2 key fields are locked. For example, a TEXTB row with
                                ' isclave 1 and isreadonly 0 stays editable when nRequest is 1,
                                ' but becomes read-only with the read-only colors when nRequest is
                                ' 2. Errors while reading isclave are ignored.
                                If nRequest = 2 Then
                                    Try
                                        If dr("isclave") = 1 Then
                                            .Properties.ReadOnly = True
                                            PintaControl(ctl)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                ' Rows flagged read-only are locked in every mode. An error while
                                ' reading this flag goes to the outer handler and shows a message.
                                If dr("isreadonly") = 1 Then
                                    .Properties.ReadOnly = True
                                    PintaControl(ctl)
                                End If
                            End With
                        Case "CHECK"
                            Dim ctl As Object = BuscaControl(dr("campo"))
                            With ctl
                                .Enabled = True
                                .Properties.ReadOnly = False
                                PintaControl(ctl)
                                .Checked = False
                                If bPrimero Then
                                    bPrimero = False
                                    .Focus()
                                End If
                                If nRequest = 2 Then
                                    Try
                                        If dr("isclave") = 1 Then
                                            .Properties.ReadOnly = True
                                            PintaControl(ctl)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If dr("isreadonly") = 1 Then
                                    .Properties.ReadOnly = True
                                    PintaControl(ctl)
                                End If
                            End With
                        ' A RADIO row matches an empty Case, and Visual Basic cases do not fall
                        ' through, so that control is left unchanged.
                        Case "RADIO"
                        Case "COMBO"
                            Dim ctl As Object = BuscaControl(dr("campo"))
                            With ctl
                                .Enabled = True
                                .Properties.ReadOnly = False
                                PintaControl(ctl)
                                ' Both Text and EditValue are cleared, so neither the typed text
                                ' nor the selected value remains.
                                .Text = ""
                                .EditValue = ""
                                If bPrimero Then
                                    bPrimero = False
                                    .Focus()
                                End If
                                If nRequest = 2 Then
                                    Try
                                        If dr("isclave") = 1 Then
                                            .Properties.ReadOnly = True
                                            PintaControl(ctl)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If dr("isreadonly") = 1 Then
                                    .Properties.ReadOnly = True
                                    Me.PintaControl(ctl)
                                End If
                            End With
                        ' MASKE and TBDEC rows also leave their controls unchanged; only DATET
                        ' rows run the block below.
                        Case "MASKE"
                        Case "TBDEC"
                        Case "DATET"
                            Dim ctl As Object = BuscaControl(dr("campo"))
                            With ctl
                                .Enabled = True
                                .Properties.ReadOnly = False
                                Me.PintaControl(ctl)
                                Try
                                    ' Dates start at the working date from MyGlobal instead of
                                    ' being left empty. If this assignment fails, the previous
                                    ' value stays.
                                    .EditValue = MyGlobal.FechaTrabajo
                                Catch ex As Exception
                                End Try
                                If nRequest = 2 Then
                                    Try
                                        If dr("isclave") = 1 Then
                                            .Properties.ReadOnly = True
                                            PintaControl(ctl)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                                If dr("isreadonly") = 1 Then
                                    .Properties.ReadOnly = True
                                    PintaControl(ctl)
                                End If
                            End With
                    End Select
                Catch ex As Exception
                    ' Any other error on a row is shown with the method's name as the caption, and
                    ' the loop moves on to the next row.
                    If iPage > 1 Then MessageBox.Show(ex.Message, "LIMPIACONTROLES")
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets colors and the tab stop from the control's ReadOnly flag, so callers must set that flag
    ''' before calling.
    ''' </summary>
    Protected Sub PintaControl(ByRef pObj As Object)
        Try
            If pObj.Properties.ReadOnly Then
                pObj.ForeColor = MyGlobal.ColorReadOnlyFore
                pObj.BackColor = MyGlobal.ColorReadOnlyBack
                pObj.TabStop = False
            Else
                ' Assigning Nothing returns the back color to its default, and Tab can reach the
                ' control again.
                pObj.BackColor = Nothing
                pObj.TabStop = True
            End If
        Catch ex As Exception
            ' An object without a Properties member lands here and only has its back color reset.
            pObj.BackColor = Nothing
        End Try
    End Sub
#End Region
#Region " Controles del formulario "
    Public Overridable Sub btAceptar_Click(sender As System.Object, e As System.EventArgs)
        ' Records acceptance by setting nResponse to 1.
        Me.nResponse = 1
    End Sub
    Private Sub btActualizarEstructura_Click(ByRef pObj As Object)
    End Sub
    Public Overridable Sub gDatos_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            ' On every repaint, shows the first view's row count as the record count. Errors, such
            ' as a grid with no views, are ignored.
            HMostrarNumRegistro(gDatos.Views(0).RowCount)
        Catch ex As Exception
        End Try
    End Sub
    Public Overridable Sub BaseGridView1_FocusedRowLoaded(sender As System.Object, e As System.EventArgs)
        ' Reruns the query for the current request with three empty strings and the form's
        ' bSelectDual setting.
        ConsultaSegunRequest("", "", "", Me.bSelectDual)
    End Sub
    Public Overridable Sub btCancel_Click(sender As System.Object, e As System.EventArgs)

    End Sub
#End Region
End Class
