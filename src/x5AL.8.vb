Partial Public Class x5AL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills missing default ledger accounts on company record 1, then on tax records 3 to 6. A
    ''' field is only set when it is still 0 and the segment lookup returns an internal account
    ''' above 0, so values already set are never overwritten.
    ''' </summary>
    Private Sub t3P1()
        Dim cRta As String = "0"
        Dim o1 As Object = New Object
        Dim o As Object = New cEmpresa
        Dim o2 As Object = New Object
        Dim o3 As Object = New cPlanCuentas
        o1 = o.nGet(1)
        ' A company number of 0 skips the company defaults, but the tax records below are still
        ' processed.
        If o1.NroEmpresa > 0 Then
            If o1.CtaDEU = 0 Then
                o2 = o3.nGetByCtaSegmento("1.001.004.001.000.000.000.000.000")
                If o2.CtaInterna > 0 Then
                    o1.CtaDEU = o2.CtaInterna
                    ' Each default is saved as soon as it is set, so a later lookup that finds
                    ' nothing does not undo an earlier one.
                    cRta = o.nMod(o1, 999, 0)
                End If
            End If

            If o1.CtaPRO = 0 Then
                o2 = o3.nGetByCtaSegmento("2.001.001.001.000.000.000.000.000")
                If o2.CtaInterna > 0 Then
                    o1.CtaPRO = o2.CtaInterna
                    cRta = o.nMod(o1, 999, 0)
                End If
            End If

            If o1.CtaGAS = 0 Then
                o2 = o3.nGetByCtaSegmento("2.001.001.002.000.000.000.000.000")
                If o2.CtaInterna > 0 Then
                    o1.CtaGAS = o2.CtaInterna
                    cRta = o.nMod(o1, 999, 0)
                End If
            End If
        End If

        Dim Dim2 As Object = New Object
        Dim Dim1 As Object = New cParametros

        ' Covers four records, 3, 4, 5 and 6. Records with CodAFIP = 0 keep their accounts
        ' untouched.
        For n = 3 To 6
            Dim2 = New Object
            Dim2 = Dim1.nGet(n)
            If Dim2.CodAFIP <> 0 Then
                If Dim2.CtaDebFiscal = 0 Then
                    ' Debit and credit are checked separately, so a record missing only one of
                    ' them gets only that one filled.
                    o2 = o3.nGetByCtaSegmento("2.001.005.001.001.000.000.000.000")
                    If o2.CtaInterna > 0 Then
                        Dim2.CtaDebFiscal = o2.CtaInterna
                        cRta = Dim1.nMod(Dim2, 999, 0)
                    End If
                End If
                If Dim2.CtaCredFiscal = 0 Then
                    o2 = o3.nGetByCtaSegmento("1.001.005.029.000.000.000.000.000")
                    If o2.CtaInterna > 0 Then
                        Dim2.CtaCredFiscal = o2.CtaInterna
                        cRta = Dim1.nMod(Dim2, 999, 0)
                    End If
                End If
            End If
        Next n

    End Sub
    Private Sub q3NJ(ByVal sender As Object, ByVal e As Object)
        ' The wait cursor covers opening the window and is set back once the call returns.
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
        Call t5BF()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub e9RM(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call t5BF()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub s2MA(ByVal sender As Object, ByVal e As Object)
        Dim oRte As Object = New Object
        Dim frmRte As Object = New Object
        If frmRte.bAcceso = True Then
            ' Shown modally, so the selection is read only after the dialog closes.
            frmRte.ShowDialog()
            Try
                oRte = frmRte.eReteDep
                ' The next window opens only when the chosen code is not blank after trimming. An
                ' exception while reading the selection leaves it unopened.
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
    ''' Without access the window is never shown.
    ''' </summary>
    Private Sub w3GT(ByVal formulario As System.Windows.Forms.Form, ByVal acceso As Boolean)
        If acceso Then
            With formulario
                ' Setting MdiParent makes the window open inside the main window instead of as a
                ' separate top-level window.
                .MdiParent = Me
                .Show()
            End With
        Else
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
        Call t5BF()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Zc94(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call t5BF()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses late-bound Scripting.FileSystemObject through COM. GetFile raises an error when the
    ''' path does not exist, and this function does not catch it.
    ''' </summary>
    Private Function Tn83(ByVal cArchivo As String) As DateTime
        Dim fObj, f As Object

        fObj = CreateObject("Scripting.FileSystemObject")
        f = fObj.GetFile(cArchivo)
        Tn83 = f.DateLastModified
        ' Releases the COM references once the date has been copied into the return value.
        f = Nothing
        fObj = Nothing
    End Function
    Private Sub Bj3t(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Call t5BF()
        Dim f As Object = New Object
        Call OpenChildForm(f, f.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
End Class
