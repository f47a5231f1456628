' Adds captions to the pages xPage1 to xPage3 and handles focus colouring and combo filtering for
' the editors wired to these handlers. The handlers use late binding on sender, so they work with
' any editor whose Properties exposes ReadOnly. Editable editors take MyGlobal.ColorFocus on enter
' and lose it on leave. Read-only editors are passed to PintaControl instead.
Imports System.Data.SqlClient


Partial Public Class frmABM

#Region "Declarations"
#End Region

#Region "Methods"
#Region "Public"
    ''' <summary>
    ''' A label is created only when caption is non-empty. leftPos and topPos are converted from
    ''' strings, so non-numeric text throws at run time.
    ''' </summary>
    Private Sub AgregaEtiqueta(ByVal leftPos As String, ByVal topPos As String, ByVal fieldName As String, ByVal caption As String, ByVal bold As Short, ByVal labelName As String, ByVal pageNo As Integer)

        If (caption.Length > 0) Then
            Dim lbl = New DevExpress.XtraEditors.LabelControl
            lbl.Left = leftPos
            ' Shifts the label 4 pixels below topPos, so "100" gives Top 104.
            lbl.Top = CDbl(topPos) + 4
            If labelName.Length > 0 Then
                lbl.Name = labelName
            Else
                ' Without a labelName the name comes from the field, so fieldName "Codigo" gives
                ' "lblCodigo".
                lbl.Name = "lbl" & fieldName
            End If
            lbl.Text = caption
            ' Only the value 1 makes the caption bold; any other value keeps the default font.
            If bold = 1 Then
                lbl.Font = New Global.System.Drawing.Font("Tahoma", 8.25!, Global.System.Drawing.FontStyle.Bold)
            End If

            ' A pageNo outside 1 to 3 builds the label but adds it to no page, so it never shows.
            Select Case pageNo
                Case 1
                    xPage1.Controls.Add(lbl)
                Case 2
                    xPage2.Controls.Add(lbl)
                Case 3
                    xPage3.Controls.Add(lbl)
            End Select
        End If
    End Sub

    Public Overridable Sub Texto_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlName As String = sender.name
        Dim editor As Object = sender

        ' Read-only editors go to PintaControl and never get the focus colour.
        If editor.Properties.ReadOnly = True Then
            PintaControl(editor)
            Exit Sub
        End If
        editor.BackColor = MyGlobal.ColorFocus
    End Sub

    Public Overridable Sub Texto_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlName As String = sender.name
        Dim editor As Object = sender

        If editor.Properties.ReadOnly = False Then
            ' Assigning Nothing sets both colours to the empty colour, undoing the focus colour
            ' from Texto_Enter. Read-only editors keep what PintaControl gave them.
            editor.BackColor = Nothing
            editor.ForeColor = Nothing
        End If
    End Sub

    Public Overridable Sub CheckFecha_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlName As String = sender.name
        Dim editor As Object = sender

        If editor.Properties.ReadOnly = True Then
            PintaControl(editor)
            Exit Sub
        End If
        editor.BackColor = MyGlobal.ColorFocus
    End Sub

    Public Overridable Sub CheckFecha_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlName As String = sender.name
        Dim editor As Object = sender

        If editor.Properties.ReadOnly = False Then
            editor.BackColor = Nothing
            editor.ForeColor = Nothing
        End If
    End Sub

    Public Overridable Sub Combo_FiltroContiene(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim controlName As String = sender.name
        Dim editor As Object = Nothing
        Try
            editor = sender
            ' Makes the popup match typed text anywhere in an item. A sender without this property
            ' raises an error that the Catch swallows.
            editor.Properties.PopupFilterMode = DevExpress.XtraEditors.PopupFilterMode.Contains

        Catch ex As Exception
            Try
                editor = sender
            Catch innerEx As Exception
            End Try
        End Try
    End Sub
#End Region

#End Region

End Class
