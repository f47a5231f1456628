' Looks up a control by name across three pages of the form, and opens the selected grid record
' for editing on double-click. BuscaControl queries the Controls collections of xPage1, xPage2 and
' xPage3 in that order, stops at the first result that is not Nothing, and treats any lookup
' exception as not found. GridView1_DoubleClick collects the selected grid rows and checks the
' form's two edit flags and the row count of the first view of gDatos. If every check passes, it
' calls ModificarRegistro with the form as sender.
Partial Public Class frmABM

#Region "*** fields ***"

#End Region

    ''' <summary>
    ''' Returns the first control that any page yields for nombreControl, or Nothing if none does.
    ''' The argument is typed Object, so the Controls indexer is resolved at run time.
    ''' </summary>
    Public Overridable Function BuscaControl(nombreControl As Object) As Object

        Dim x1, x2, x3 As Object
        Dim y1 As Object
        Dim y2 As Object
        Dim y3 As Object
        Dim z1, z2, z3 As Object
        Dim a1, a2, a3 As Object
        Dim b1 As Object
        Dim b2 As Object
        Dim b3 As Object
        Dim c1, c2, c3 As Object
        Dim d1, d2, d3 As Object
        Dim e1, e2, e3 As Object
        Dim f1, f2, f3 As Object
        ' o starts as Nothing and also serves as the found flag. Every later block runs only while
        ' o is still Nothing, so a result is never overwritten once it is set.
        Dim o As Object = Nothing

        ' A lookup that throws, for instance because the page object is Nothing or the collection
        ' rejects the key, is swallowed and counts as not found.
        Try
            x1 = xPage1.Controls(nombreControl)
            o = x1
        Catch
            o = Nothing
        End Try
        ' Worked case: a control that exists only on xPage3 gives Nothing at xPage1 and at xPage2.
        ' The xPage3 lookup then returns it, and every remaining block is skipped.
        If o Is Nothing Then
            Try
                x2 = xPage2.Controls(nombreControl)
                o = x2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                x3 = xPage3.Controls(nombreControl)
                o = x3
            Catch
                o = Nothing
            End Try
        End If

        ' Each later round queries the same three pages in the same order, under the same Nothing
        ' guard. A round is reached only when every earlier lookup found nothing.
        If o Is Nothing Then
            Try
                y1 = xPage1.Controls(nombreControl)
                o = y1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                y2 = xPage2.Controls(nombreControl)
                o = y2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                y3 = xPage3.Controls(nombreControl)
                o = y3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                z1 = xPage1.Controls(nombreControl)
                o = z1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                z2 = xPage2.Controls(nombreControl)
                o = z2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                z3 = xPage3.Controls(nombreControl)
                o = z3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                a1 = xPage1.Controls(nombreControl)
                o = a1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                a2 = xPage2.Controls(nombreControl)
                o = a2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                a3 = xPage3.Controls(nombreControl)
                o = a3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                b1 = xPage1.Controls(nombreControl)
                o = b1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                b2 = xPage2.Controls(nombreControl)
                o = b2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                b3 = xPage3.Controls(nombreControl)
                o = b3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                c1 = xPage1.Controls(nombreControl)
                o = c1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                c2 = xPage2.Controls(nombreControl)
                o = c2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                c3 = xPage3.Controls(nombreControl)
                o = c3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                d1 = xPage1.Controls(nombreControl)
                o = d1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                d2 = xPage2.Controls(nombreControl)
                o = d2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                d3 = xPage3.Controls(nombreControl)
                o = d3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                e1 = xPage1.Controls(nombreControl)
                o = e1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                e2 = xPage2.Controls(nombreControl)
                o = e2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                e3 = xPage3.Controls(nombreControl)
                o = e3
            Catch
                o = Nothing
            End Try
        End If

        If o Is Nothing Then
            Try
                f1 = xPage1.Controls(nombreControl)
                o = f1
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                f2 = xPage2.Controls(nombreControl)
                o = f2
            Catch
                o = Nothing
            End Try
        End If
        If o Is Nothing Then
            Try
                f3 = xPage3.Controls(nombreControl)
                o = f3
            Catch
                o = Nothing
            End Try
        End If

        ' Nothing here means no page produced a match, so callers must check for it before using
        ' the result.
        Return o
    End Function

    Public Overridable Sub GridView1_DoubleClick(sender As Object, e As EventArgs)
        Dim dgInstrucciones As Object = GridView1
        ' The array holds one DataRow per selected row, with upper bound SelectedRowsCount - 1.
        ' With 3 rows selected it spans m(0) to m(2), and with no selection it is empty.
        Dim m(CInt(dgInstrucciones.SelectedRowsCount - 1)) As DataRow
        Dim i As Integer
        For i = 0 To dgInstrucciones.SelectedRowsCount - 1
            ' GetSelectedRows(i) gives the handle of the i-th selected row, and GetDataRow turns
            ' that handle into its DataRow.
            m(i) = dgInstrucciones.GetDataRow(dgInstrucciones.GetSelectedRows(i))
        Next
        ' The selection is gathered before these checks, so it is read even when editing is
        ' disabled. If either flag is False, the handler ends without starting an edit.
        If Not bFichaEditable Then Exit Sub
        If Not bUPDATEEditable Then Exit Sub

        Try
            ' With no selection m is empty and m(0) throws, which the empty Catch swallows, so
            ' nothing is edited. Only the first selected row is tested, and the row count comes
            ' from the first view of gDatos rather than from GridView1.
            If Not m(0) Is Nothing Then
                If gDatos.Views(0).RowCount > 0 Then
                    Call ModificarRegistro(Me, EventArgs.Empty)
                End If
            End If

        Catch
        End Try

    End Sub

End Class
