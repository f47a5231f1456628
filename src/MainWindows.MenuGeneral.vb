' Menu, button and shortcut handlers for the MDI main window build a child form and hand it to
' OpenChildForm, which shows it, brings an already open copy to the front, or disposes it. Each
' handler shows the wait cursor while it builds the form. Most handlers pass the form's own
' bAcceso flag as the access decision. Two handlers choose between two form classes from the
' formref value returned by Funciones.nGet. LeeStr reads an embedded manifest resource into a byte
' array.
Imports System.IO
Imports System.Reflection


Partial Public Class MainWindows
    Inherits Form

    Private Sub MenuQV49G8T2_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        ' LeeParametros runs before the form is constructed. The same order is used for XSL9 and pruef.
        LeeParametros()
        ' bAcceso is read right after the constructor returns, so whatever value the form holds
        ' then decides in OpenChildForm whether it is shown or disposed.
        Dim frm As New qV49G8T2
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuXSL9_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New XSL9
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuBAMBIT_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New bAMBIT
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTAux4_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tAux4
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTAux5_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tAux5
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTAux6_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tAux6
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTAux7_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tAux7
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTAux8_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tAux8
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuBaux9_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New baux9
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtpag_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltpag
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLempre_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New lempre
        ' True is passed instead of bAcceso, so lempre is always shown unless the single-instance
        ' check finds an open copy first.
        OpenChildForm(frm, True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuPgate_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New pgate
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtagen2_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltagen2
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtagen3_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltagen3
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTagen4_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tagen4
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtagen5_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltagen5
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtagen6_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltagen6
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuLtagen7_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltagen7
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Does the duplicate check before the access check. If an open child already has the same
    ''' Name, that child is activated even when the new instance's hasAccess is False. The new
    ''' instance is disposed in every path except the one where it is shown.
    ''' </summary>
    Private Sub OpenChildForm(childForm As Form, hasAccess As Boolean)
        Dim userConn As New UserConnection
        ' The UserConnection built on the previous line is replaced at once by the result of
        ' GetParam(18, UserConnected). Only its V01 field is used here.
        userConn = [Funciones].GetParam(18, MyGlobal.UserConnected)
            ' The single-instance rule applies only when V01 is "0". With any other value, a
            ' second copy of the same form opens beside the first.
            If userConn.V01 = "0" Then
                Dim children() As Form = Me.MdiChildren
                For Each child As Form In children
                    ' Matching uses the Name property, not the .NET type. Any open child whose
                    ' Name equals the new form's Name counts as a duplicate.
                    If child.Name = childForm.Name Then
                        childForm.Dispose()
                        ' childForm is passed ByVal, so this only clears the local parameter. The
                        ' caller's variable still refers to the disposed form.
                        childForm = Nothing
                        child.Activate()
                        Exit Sub
                    End If
                Next
            End If
            ' When access is denied, the form has been constructed but is never shown. Dispose
            ' releases it without any message to the user.
            If (hasAccess = True) Then
                childForm.MdiParent = Me
                childForm.Show()
            Else
                childForm.Dispose()
                childForm = Nothing
            End If
    End Sub

    Private Sub MenuSeleccion_Click(ByVal sender As Object, ByVal e As Object)
        Call SELECCION_Formularios()
    End Sub

    ''' <summary>
    ''' nGet(3) returns a UserConnection whose formref picks the form class: 0 gives frmSeleccion
    ''' and 1 gives frmSeleccionEmpresa. frm is assigned only in those two cases.
    ''' </summary>
    Private Sub SELECCION_Formularios()
        Me.Cursor = Cursors.WaitCursor
        Dim userConn As New UserConnection, fxEL As New Funciones, formIndex As Integer = 3
        Dim frm As Object
        userConn = fxEL.nGet(formIndex)
        Select Case userConn.formref
            Case 0
                frm = New frmSeleccion
            Case 1
                frm = New frmSeleccionEmpresa
        End Select

        ' frm is typed Object, so frm.bAcceso is resolved by late binding at run time. This works
        ' whichever of the two form classes was created.
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnUsOp_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New UsOp
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuPruef_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        LeeParametros()
        Dim frm As New pruef
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuHisusACCTRA_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New hisusACCTRA
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuTalonario_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New talonario
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuTagen1_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New tagen1
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnCole_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ccoleg
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub MenuAutGestores_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New AUTGESTORES
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' The four shortcut tests are separate Ifs, but each needs a different key code, so one key
    ''' press triggers at most one of them.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.F5 AndAlso e.Modifiers = Keys.Control Then
            Me.Cursor = Cursors.WaitCursor
            Dim cursorForm As New Cursores
            ' cResul gets one empty string before the dialog opens.
            cursorForm.cResul.Add("")
            ' ShowDialog blocks until the dialog closes. A form shown modally is not disposed when
            ' it closes, which is why Dispose follows.
            cursorForm.ShowDialog()
            cursorForm.Dispose()
            cursorForm = Nothing

            Me.Cursor = Cursors.Default
        End If
        If e.KeyCode = Keys.F11 AndAlso e.Modifiers = Keys.Alt Then
            Me.Cursor = Cursors.WaitCursor
            Dim frm As New estmeg

            OpenChildForm(frm, frm.bAcceso)
            Me.Cursor = Cursors.Default
        End If

        If e.KeyCode = Keys.F12 AndAlso e.Modifiers = Keys.Alt Then
            Dim conexion As New LANNOVIA_CONEX
            ' The confirmation message is shown once nTabFormAUTO returns. No result from that
            ' call is checked.
            conexion.nTabFormAUTO()
            MsgBox("Formularios OK")
        End If

        If e.KeyCode = Keys.D0 AndAlso e.Alt AndAlso e.Control Then
            Me.Cursor = Cursors.WaitCursor
            Dim frm As New pollys
            OpenChildForm(frm, frm.bAcceso)
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' The resource name is "&lt;calling assembly name&gt;.&lt;myInt&gt;", so an assembly named App
    ''' and myInt "x.bin" look up "App.x.bin". The assembly searched is the one whose code called
    ''' LeeStr. A missing resource raises FileNotFoundException with the full name. Otherwise the
    ''' whole stream is returned as bytes.
    ''' </summary>
    Friend Shared Function LeeStr(ByVal myInt As String) As Byte()
        Dim thisAsm As Assembly = Assembly.GetCallingAssembly
        Dim resName As String = String.Format(
                "{0}.{1}", thisAsm.GetName.Name, myInt)

        Using res As Stream = thisAsm.GetManifestResourceStream(resName)
            If (res Is Nothing) Then
                Throw New FileNotFoundException(
                        String.Format("Required resource '{0}' was not found.",
                                      resName), resName)
            Else
                ' The nested Using blocks close both the memory stream and the resource stream
                ' even though Return leaves from inside them.
                Using s As New MemoryStream()
                    res.CopyTo(s)
                    Return s.ToArray()
                End Using
            End If
        End Using
    End Function


    Private Sub MenuAmhAG_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New amhAG
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cmbStandGest_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New strgSg1
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuBolasGrupo_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New bolasGrupo
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuPFGEN3_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New PFGEN3
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuPclass7_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New Pclass7
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuPysclassdiciones3_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New pysclassdiciones3
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub MenuPysclass_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New pysclass
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub btnPkGroup_Click(ByVal sender As Object, ByVal e As Object)
        ' The flag is set before Ex08 runs and is not reset in this handler.
        bAmbitoButtonLic = True
        Ex08()
    End Sub
    Private Sub BConsultaPR1_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New VGGVSTATE
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MenuNavega_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        ' Follows the same pattern as SELECCION_Formularios but with index 62: formref 0 opens
        ' lnavega and 1 opens lemprnavega. As there, frm is typed Object, so bAcceso is
        ' late-bound.
        Dim userConn As New UserConnection, fxEL As New Funciones, formIndex As Integer = 62
        Dim frm As Object
        userConn = fxEL.nGet(formIndex)
        Select Case userConn.formref
            Case 0
                frm = New lnavega
            Case 1
                frm = New lemprnavega
        End Select
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens lemprnavega directly, without the formref choice that MenuNavega makes.
    ''' </summary>
    Private Sub MenuLemprnavega_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New lemprnavega
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mtiaiComp_Click(ByVal sender As Object, ByVal e As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim frm As New ltiaiempr
        OpenChildForm(frm, frm.bAcceso)
        Me.Cursor = Cursors.Default
    End Sub

End Class
