' Dialog of the data-entry base form.
Public Module Dialogos
    ' Question with a title, a message and buttons; Mostrar gives back the pressed button's text.
    Public Class frmMensaje
        Inherits Form
        Private ReadOnly lblMensaje As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Private ReadOnly pnlBotones As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
        ''' <summary>
        ''' Stays empty unless a button is clicked, so Mostrar returns an empty string when the
        ''' dialog is closed from the title bar.
        ''' </summary>
        Private cRespuesta As String = ""

        Public Sub New()
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            ClientSize = New Size(380, 130)
            Controls.Add(lblMensaje)
            Controls.Add(pnlBotones)
        End Sub

        Public Sub AgregarTitulo(ByVal cTitulo As String)
            Text = cTitulo
        End Sub

        Public Sub AgregarMensaje(ByVal cMensaje As String)
            lblMensaje.Text = cMensaje
        End Sub

        Public Sub AgregarBoton(ByVal cTexto As String)
            Dim b As New Button With {.Text = cTexto, .Name = "but" & cTexto}
            ' The lambda captures cTexto, so each button reports its own text, and Close ends the
            ' modal loop started in Mostrar.
            AddHandler b.Click, Sub()
                                    cRespuesta = cTexto
                                    Close()
                                End Sub
            ' With right-to-left flow, the first button added sits at the right edge.
            pnlBotones.Controls.Add(b)
        End Sub

        Public Function Mostrar() As String
            ' Blocks until a button handler or the title bar closes the form, then returns what
            ' the handler stored.
            ShowDialog()
            Return cRespuesta
        End Function
    End Class
End Module
