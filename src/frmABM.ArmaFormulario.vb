' Builds an editing screen at run time from layout rows fetched through dsFormulario.
' ArmaFormulario picks the highest layout level from nFORMEmp down that returns rows, decrypts the
' cells, sorts the rows by their numeric Orden value, and creates one DevExpress editor per row.
' Most editors get a caption through AgregaEtiqueta, and each control goes onto xPage1, xPage2 or
' xPage3. The method reads nFORMEmp, nCueFORMNro and nFORMNro, and writes the shared fields
' dtControles, sFormNAME, bRadGrupo and sQueryGrilla. It also sets the caption of oFormActual. The
' grid query is fetched last, so it can use the level that was chosen for the layout.
Partial Public Class frmABM
    Public Sub ArmaFormulario()

        ' One loader serves both the layout request in the loop and the grid query at the end of
        ' the method.
        Dim loader = New dsFormulario
        Dim dsControles As DataSet
        Dim nPostAux As Integer
        Dim nPostPart As Integer

        Dim nNivel As Integer
        Dim i As Integer
        ' Tries layout levels from nFORMEmp down to 0 and keeps the first one that returns rows.
        ' If none returns rows, nNivel stays 0 and dtControles is the empty table from level 0.
        For i = nFORMEmp To 0 Step -1

            ' Both arguments are encrypted before the call. The layout is keyed by nCueFORMNro,
            ' while the form name and grid query below use nFORMNro.
            dsControles = loader.nArmaForm(UFunc.UFunciones.Encriptar(i.ToString), UFunc.UFunciones.Encriptar(nCueFORMNro.ToString))
            ' dtControles is a field, not a local, so the chosen table stays visible to other
            ' members of the class after this method returns.
            dtControles = dsControles.Tables(0)
            If dtControles.Rows.Count > 0 Then
                nNivel = i
                Exit For
            End If
        Next

        ' Decrypts every cell in place. The inner loop probes column indexes 0 to 100 and stops at
        ' the first one that throws. For a 12-column table, index 12 raises and ends the loop. A
        ' cell that fails to decrypt also ends it, which leaves every later column of that row
        ' still encrypted.
        For Each dr As DataRow In dtControles.Rows
            For j = 0 To 100
                Try
                    dr(j) = UFunc.UFunciones.Desencriptar(dr(j).ToString)
                Catch ex As Exception
                    Exit For
                End Try
            Next
        Next

        ' The view is created before the computed column is added, but it wraps the same table, so
        ' it can still sort on nOrden.
        Dim dv As DataView
        dv = New DataView(dtControles)
        ' The sort comes after decryption so that rows are ordered by the decrypted Orden values,
        ' read as numbers, since decrypted values are text.
        dtControles.Columns.Add("nOrden", GetType(Integer), "Convert(Orden, 'System.Int32')")
        dv.Sort = "nOrden" 'ASC
        ' ToTable copies the rows in sorted order into a new table, which replaces dtControles.
        ' The copy keeps the nOrden column. Because the sort is numeric, Orden "10" comes after
        ' "9" and not after "1".
        dtControles = dv.ToTable

        ' Guards the one-time form-name lookup below.
        Dim entro = False

        '  CREACION DE CONTROLES *************************
        Dim iPage As Integer = 0
        For Each dr As DataRow In dtControles.Rows
            Try
                ' Runs only for the first row. It reads the form name once and fills oFormActual only
                ' when it is still empty.
                If entro = False Then
                    entro = True
                    Dim dReg As Object

                    Dim VarNombreForm As New dsFormulario
                    ' The result is used late-bound through .nomform and .name, so a missing
                    ' member fails only at run time. The outer Catch then reports it for this
                    ' first row.
                    dReg = VarNombreForm.nGet(nFORMNro)
                    If oFormActual.Text.Length = 0 Then
                        oFormActual.Text = dReg.nomform
                    End If
                    sFormNAME = dReg.name
                End If
                ' Rows that share a postop value are stacked 25 pixels apart, and a change of
                ' postop restarts at that value. For postop 100, 100, 100 and then 40, the tops
                ' are 100, 125, 150 and then 40. The check compares only against the previous row.
                ' Because nPostPart starts at 0, a first row with postop 0 gets top 25, not 0.
                If nPostPart <> dr("postop") Then
                    nPostAux = dr("postop") - 25
                    nPostPart = dr("postop")
                End If
                ' This step runs before the type is checked, so a row with an unknown TipoControl
                ' still uses up a 25-pixel slot.
                nPostAux = nPostAux + 25

                Try
                    ' A missing or unconvertible page value puts the control on page 2.
                    iPage = dr("page")
                Catch ex As Exception
                    iPage = 2
                End Try

                ' Only the five listed codes create anything. Any other value adds no control and
                ' no caption.
                Select Case dr("TipoControl")
                    Case "LABEL"
                        ' Every listed control type clears bRadGrupo, so the flag is False after
                        ' any recognised row.
                        bRadGrupo = False
                        ' A label row passes a fixed "0" as the required flag and passes its campo
                        ' value, while the other types pass "". It is placed at posleft, not
                        ' leftlabel.
                        AgregaEtiqueta(dr("posleft"), nPostAux, dr("orden"), dr("label"), "0", dr("campo"), iPage)
                    Case "TEXTB"
                        bRadGrupo = False
                        Dim TextBox = New DevExpress.XtraEditors.TextEdit
                        Dim iAlto As Integer
                        Try
                            ' A missing, non-numeric or out-of-range height, such as 40000, which
                            ' overflows Int16, counts as 0. In that case the editor stays
                            ' single-line at its default height.
                            iAlto = System.Convert.ToInt16(dr("posheight"))
                        Catch ex As Exception
                            iAlto = 0
                        End Try

                        If iAlto <> 0 Then
                            If TypeOf TextBox Is Object Then
                                ' A nonzero height replaces the editor with a multiline one. The
                                ' properties are assigned only after this point, so nothing set
                                ' earlier is lost.
                                TextBox = New DevExpress.XtraEditors.TextEdit With {.Multiline = True}
                            End If
                            TextBox.Height = dr("posheight")
                        End If

                        TextBox.TabIndex = dr("orden")
                        TextBox.Left = dr("posleft")
                        TextBox.Top = nPostAux
                        TextBox.Width = dr("poswidth")
                        TextBox.Name = dr("campo")
                        ' A null or non-numeric posmaxlen throws here. The outer Catch then skips
                        ' the rest of this row, and the text box is never added.
                        TextBox.Properties.MaxLength = dr("posmaxlen")

                        Dim sMascara As String = ""

                        Try
                            sMascara = dr("ismascara")
                        Catch ex As Exception
                            sMascara = ""
                        End Try

                        If sMascara.Length > 0 Then
                            ' The first three characters choose the mask type. For example,
                            ' "NUMn2" gives a Numeric mask "n2", and "SIM(999)" gives a Simple
                            ' mask "(999)". Any other prefix keeps the whole string as a Numeric
                            ' mask. A mask shorter than three characters throws, and the outer
                            ' Catch drops the whole row.
                            Dim sTipoMasc = sMascara.Substring(0, 3)
                            Select Case sTipoMasc
                                Case "SIM" ' "Simple"
                                    TextBox.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Simple
                                    sMascara = sMascara.Substring(3, sMascara.Length - 3)

                                Case "NUM" '"Numerico"
                                    TextBox.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                                    sMascara = sMascara.Substring(3, sMascara.Length - 3)

                                Case Else
                                    TextBox.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
                            End Select

                            TextBox.Properties.Mask.EditMask = sMascara
                            TextBox.Properties.Mask.UseMaskAsDisplayFormat = True
                        End If

                        ' The codes are I, D and C. Any other value, including an empty one,
                        ' aligns the text to the near side.
                        Select Case dr("posalig")
                            Case "I"
                                TextBox.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                            Case "D"
                                TextBox.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
                            Case "C"
                                TextBox.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                            Case Else
                                TextBox.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                        End Select

                        ' The If has no body. Its only effect is that a value which can't be
                        ' compared with 1 is replaced by "0" before it is passed to AgregaEtiqueta.
                        Try
                            If dr("isreq") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("isreq") = "0"
                        End Try

                        Try
                            ' A value that can't be compared with 1 is rewritten as "0" in the row
                            ' itself, so later reads of dtControles see the normalised value.
                            If dr("isreadonly") = 1 Then
                                TextBox.Properties.ReadOnly = True
                                PintaControl(TextBox)
                            End If
                        Catch ex As Exception
                            dr("isreadonly") = "0"
                        End Try

                        ' radvalor shifts only the caption, not the editor. With a top of 125 and
                        ' radvalor 3, the label is placed at 128.
                        Dim nRadValor As Integer = 0

                        Try
                            nRadValor = dr("radvalor")
                        Catch ex As Exception
                            nRadValor = 0
                        End Try

                        ' A page other than 1 to 3 adds the editor to no page, yet AgregaEtiqueta
                        ' is still called with that page.
                        Select Case iPage
                            Case 1
                                xPage1.Controls.Add(TextBox)
                            Case 2
                                xPage2.Controls.Add(TextBox)
                            Case 3
                                xPage3.Controls.Add(TextBox)
                        End Select

                        AgregaEtiqueta(dr("leftlabel"), nPostAux + nRadValor, dr("orden"), dr("label"), dr("isreq"), "", iPage)

                    Case "CHECK"
                        bRadGrupo = False
                        Dim Check = New DevExpress.XtraEditors.CheckEdit

                        Check.TabIndex = dr("orden")
                        Check.Left = dr("posleft")
                        Check.Top = nPostAux
                        Check.Name = dr("campo")
                        Check.Text = ""
                        ' The width is fixed at 15 and the text is empty, so the visible caption
                        ' comes only from the separate label.
                        Check.Width = 15

                        Try
                            If dr("isreq") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("isreq") = "0"
                        End Try

                        Try
                            If dr("isreadonly") = 1 Then
                                Check.Properties.ReadOnly = True
                                PintaControl(Check)
                            End If
                        Catch ex As Exception
                            dr("isreadonly") = "0"
                        End Try

                        Select Case iPage
                            Case 1
                                xPage1.Controls.Add(Check)
                            Case 2
                                xPage2.Controls.Add(Check)
                            Case 3
                                xPage3.Controls.Add(Check)
                        End Select

                        AgregaEtiqueta(dr("leftlabel"), nPostAux, dr("orden"), dr("label"), dr("isreq"), "", iPage)

                    Case "DATET"
                        bRadGrupo = False

                        Dim DateTimePicker = New DevExpress.XtraEditors.DateEdit

                        DateTimePicker.TabIndex = dr("orden")
                        DateTimePicker.Left = dr("posleft")
                        DateTimePicker.Top = nPostAux
                        ' The width is fixed at 80 regardless of poswidth. The "d" edit mask is
                        ' the standard short date pattern.
                        DateTimePicker.Width = 80
                        DateTimePicker.Name = dr("campo")

                        DateTimePicker.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
                        DateTimePicker.Properties.Mask.EditMask = "d"

                        Try
                            If dr("isreq") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("isreq") = "0"
                        End Try

                        Try
                            If dr("isreadonly") = 1 Then
                                DateTimePicker.Properties.ReadOnly = True
                                PintaControl(DateTimePicker)
                            End If
                        Catch ex As Exception
                            dr("isreadonly") = "0"
                        End Try

                        Select Case iPage
                            Case 1
                                xPage1.Controls.Add(DateTimePicker)
                            Case 2
                                xPage2.Controls.Add(DateTimePicker)
                            Case 3
                                xPage3.Controls.Add(DateTimePicker)
                        End Select

                        AgregaEtiqueta(dr("leftlabel"), nPostAux, dr("orden"), dr("label"), dr("isreq"), "", iPage)

                    Case "COMBO"
                        bRadGrupo = False
                        ' Only position, size and name are set here. No data source is attached to
                        ' the lookup in this method.
                        Dim Combo = New DevExpress.XtraEditors.LookUpEdit
                        Combo.TabIndex = dr("orden")
                        Combo.Left = dr("posleft")
                        Combo.Top = nPostAux
                        Combo.Width = dr("poswidth")
                        Combo.Name = dr("campo")

                        ' ev_pre and ev_post are normalised to "0" in the row, in the same way as
                        ' isreq.
                        Try
                            If dr("ev_pre") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("ev_pre") = "0"
                        End Try
                        Try
                            If dr("ev_post") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("ev_post") = "0"
                        End Try
                        Try
                            If dr("isreq") = 1 Then
                            End If
                        Catch ex As Exception
                            dr("isreq") = "0"
                        End Try

                        Try
                            If dr("isreadonly") = 1 Then
                                Combo.Properties.ReadOnly = True
                                PintaControl(Combo)
                            End If
                        Catch ex As Exception
                            dr("isreadonly") = "0"
                        End Try

                        ' Any failure while setting the popup options is ignored, and the combo is
                        ' still added.
                        Try
                            Combo.Properties.BestFitMode = DevExpress.XtraEditors.Controls.BestFitMode.BestFitResizePopup
                            Combo.Properties.PopupSizeable = True
                            Combo.Properties.PopupFormMinSize = New System.Drawing.Size(400, 100)
                        Catch ex As Exception

                        End Try

                        Select Case iPage
                            Case 1
                                xPage1.Controls.Add(Combo)
                            Case 2
                                xPage2.Controls.Add(Combo)
                            Case 3
                                xPage3.Controls.Add(Combo)
                        End Select

                        AgregaEtiqueta(dr("leftlabel"), nPostAux, dr("orden"), dr("label"), dr("isreq"), "", iPage)

                    Case "BUTON"
                        bRadGrupo = False
                        Dim BotonClick = New DevExpress.XtraEditors.SimpleButton

                        BotonClick.TabIndex = dr("orden")
                        BotonClick.Left = dr("posleft")
                        BotonClick.Top = nPostAux

                        Try
                            BotonClick.Width = dr("poswidth")
                        Catch ex As Exception
                            ' A bad width shows a message captioned with the control type and
                            ' falls back to 120. A bad height falls back silently to 24.
                            MessageBox.Show("Error en propiedad", dr("TipoControl"))
                            BotonClick.Width = 120
                        End Try

                        Try
                            BotonClick.Height = dr("posheight")
                        Catch ex As Exception
                            BotonClick.Height = 24
                        End Try

                        BotonClick.Name = dr("campo")
                        BotonClick.Text = dr("label")

                        Try
                            If dr("isreadonly") = 1 Then
                                ' A read-only button is disabled rather than painted, and no
                                ' caption label is created for buttons.
                                BotonClick.Enabled = False
                            End If
                        Catch ex As Exception
                            dr("isreadonly") = "0"
                        End Try

                        ' Buttons are left out of tab navigation even though TabIndex is set.
                        BotonClick.TabStop = False

                        Select Case iPage
                            Case 1
                                xPage1.Controls.Add(BotonClick)
                            Case 2
                                xPage2.Controls.Add(BotonClick)
                            Case 3
                                xPage3.Controls.Add(BotonClick)
                        End Select
                End Select


            Catch ex As Exception
                ' Any failure in a row is shown to the user and the loop moves on to the next row.
                ' Controls already added for the failing row stay on the page.
                Dim y = ex.Message
                MessageBox.Show(y, "DINAMICFORM")
            End Try

        Next

        ' nNivel is the level whose layout was used. If no level returned rows it is 0. The grid
        ' query is keyed by nFORMNro, not nCueFORMNro.
        sQueryGrilla = loader.nArmaQueryGrilla(UFunc.UFunciones.Encriptar(nNivel.ToString), UFunc.UFunciones.Encriptar(nFORMNro.ToString))
    End Sub

End Class
