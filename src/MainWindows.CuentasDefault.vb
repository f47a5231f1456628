' Fills in missing default account links on company record 1 and on parameter records 3 to 6, by
' looking up fixed segment codes in the chart of accounts and saving each record after each link
' it sets. Most other members are menu handlers that follow one pattern: show a wait cursor,
' sometimes run LeeParametros first, pass a new child form and its bAcceso flag to OpenChildForm,
' then restore the cursor. s2MA shows a modal dialog first and opens its child only when the
' dialog returns a non-blank Codigo. MuestraFormulario shows a form inside this MDI window only
' when access is granted. ObtieneFechaModificacion reads a file's last-modified time through the
' COM FileSystemObject.
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    Private Sub CompletaCuentasDefault()
        Dim cRta As String = "0"
        Dim oEmpresa As Object
        Dim oEmpresaCtl As Object = New cEmpresa
        Dim oCuenta As Object
        Dim oPlanCuentasCtl As Object = New cPlanCuentas
        ' Only company record 1 is completed, and only when the lookup returns a positive
        ' NroEmpresa.
        oEmpresa = oEmpresaCtl.nGet(1)
        If oEmpresa.NroEmpresa > 0 Then
            ' A zero slot counts as unassigned, and a slot that already holds an account is never
            ' overwritten, so running this again after every slot is filled changes nothing.
            If oEmpresa.CtaDEU = 0 Then
                oCuenta = oPlanCuentasCtl.nGetByCtaSegmento("1.001.004.001.000.000.000.000.000")
                ' The lookup counts as found only when CtaInterna is positive; otherwise the slot
                ' stays zero and no save happens.
                If oCuenta.CtaInterna > 0 Then
                    oEmpresa.CtaDEU = oCuenta.CtaInterna
                    ' The same object is saved after each link it gets, so each later save also
                    ' carries the earlier links. For example, if CtaDEU and CtaGAS are zero and
                    ' both accounts exist, nMod runs twice, and the second save holds both links.
                    cRta = oEmpresaCtl.nMod(oEmpresa, 999, 0)
                End If
            End If

            If oEmpresa.CtaPRO = 0 Then
                oCuenta = oPlanCuentasCtl.nGetByCtaSegmento("2.001.001.001.000.000.000.000.000")
                If oCuenta.CtaInterna > 0 Then
                    oEmpresa.CtaPRO = oCuenta.CtaInterna
                    cRta = oEmpresaCtl.nMod(oEmpresa, 999, 0)
                End If
            End If

            If oEmpresa.CtaGAS = 0 Then
                oCuenta = oPlanCuentasCtl.nGetByCtaSegmento("2.001.001.002.000.000.000.000.000")
                If oCuenta.CtaInterna > 0 Then
                    oEmpresa.CtaGAS = oCuenta.CtaInterna
                    cRta = oEmpresaCtl.nMod(oEmpresa, 999, 0)
                End If
            End If
        End If

        Dim oAlicuota As Object
        Dim oAlicuotaCtl As Object = New cParametros

        ' Covers four parameter records, 3 through 6 inclusive. Records whose CodAFIP is 0 are
        ' skipped entirely.
        For n = 3 To 6
            oAlicuota = oAlicuotaCtl.nGet(n)
            If oAlicuota.CodAFIP <> 0 Then
                If oAlicuota.CtaDebFiscal = 0 Then
                    ' Every record in the loop that lacks a debit account gets this same account.
                    ' If records 3 and 5 both have CtaDebFiscal = 0, both end up pointing to it.
                    oCuenta = oPlanCuentasCtl.nGetByCtaSegmento("2.001.005.001.001.000.000.000.000")
                    If oCuenta.CtaInterna > 0 Then
                        oAlicuota.CtaDebFiscal = oCuenta.CtaInterna
                        cRta = oAlicuotaCtl.nMod(oAlicuota, 999, 0)
                    End If
                End If
                ' The credit side follows the same rule with its own fixed segment and is saved
                ' separately, so one record can be saved twice in a single pass.
                If oAlicuota.CtaCredFiscal = 0 Then
                    oCuenta = oPlanCuentasCtl.nGetByCtaSegmento("1.001.005.029.000.000.000.000.000")
                    If oCuenta.CtaInterna > 0 Then
                        oAlicuota.CtaCredFiscal = oCuenta.CtaInterna
                        cRta = oAlicuotaCtl.nMod(oAlicuota, 999, 0)
                    End If
                End If
            End If
        Next n

    End Sub
    ''' <summary>
    ''' The wait cursor is set before the form is built and reset after OpenChildForm returns, so it
    ''' covers the child form's construction and opening.
    ''' </summary>
    Private Sub q3NJ(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub g9SB(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub f4SE(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub j1CS(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Ei9z(ByVal sender As Object, ByVal e As Object)

        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Sb9s(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub g0GA(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Ys89(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Ga43(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Gc5m(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Lc7s(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Mm9x(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        ' LeeParametros runs before the child form is created, so the form is built only after
        ' that call has completed.
        Call LeeParametros()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub e9RM(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call LeeParametros()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub s2MA(ByVal sender As Object, ByVal e As Object)
        Dim oRte As Object = New Object
        Dim frmRte As Object = New Object
        ' The dialog is shown only when its bAcceso flag is True; otherwise the reference is
        ' dropped and nothing opens.
        If frmRte.bAcceso = True Then
            ' ShowDialog blocks until the user closes the dialog, so eReteDep is read only after
            ' the dialog is closed.
            frmRte.ShowDialog()
            Try
                oRte = frmRte.eReteDep
                ' A Codigo that is empty or only whitespace trims to length 0, so no child form
                ' opens.
                If oRte.Codigo.Trim.Length > 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    Dim f As Object = New Object
                    Call OpenChildForm(f, f.bAcceso)
                    Me.Cursor = Cursors.Default
                End If
            Catch ex As Exception

            End Try
        Else
            frmRte = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The form becomes an MDI child of this window and is shown without blocking.
    ''' </summary>
    Private Sub MuestraFormulario(ByVal formulario As System.Windows.Forms.Form, ByVal acceso As Boolean)
        If acceso Then
            With formulario
                .MdiParent = Me
                .Show()
            End With
        Else
            ' formulario is passed ByVal, so setting it to Nothing affects only this local copy.
            ' The caller's reference and the form object stay as they were.
            formulario = Nothing
        End If
    End Sub
    Private Sub f5BL(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub p4AL(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub k0F9(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub t3JW(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Mg79(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub g1P2(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub q3R2(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Bc95(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub g6DH(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call LeeParametros()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Zc94(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call LeeParametros()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses late binding on the COM Scripting.FileSystemObject, so the call is resolved at run
    ''' time. GetFile raises an error when the path does not name an existing file.
    ''' </summary>
    Private Function ObtieneFechaModificacion(ByVal cArchivo As String) As DateTime
        Dim fObj, f As Object

        fObj = CreateObject("Scripting.FileSystemObject")
        f = fObj.GetFile(cArchivo)
        ' The result is returned by assigning to the function name, and it is the file's
        ' DateLastModified value.
        ObtieneFechaModificacion = f.DateLastModified
        ' Both COM references are released before the function returns.
        f = Nothing
        fObj = Nothing
    End Function
    Private Sub Bj3t(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        ' LeeParametros runs before the child form is created, the same order used by the other
        ' handlers that call it.
        Call LeeParametros()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
End Class
