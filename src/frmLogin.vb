''' <summary>
''' Login dialog of the start: the user number and password are checked against the users table;
''' nLogin tells the main window whether they matched.
''' </summary>
Public Class frmLogin
    Inherits Form

    ''' <summary>
    ''' Checks the typed user number and password with one parameterized query and, on a match,
    ''' stores the user's number and name in MyGlobal before closing with OK. nLogin stays False
    ''' after a cancel or while no attempt has matched, so the caller can read it after the dialog
    ''' closes. A failed attempt keeps the dialog open, shows a message and clears only the
    ''' password.
    ''' </summary>
    Public nLogin As Boolean = False
    Friend WithEvents txtUsuario As New TextBox With {.Name = "txtUsuario", .Left = 100, .Top = 15, .Width = 150}
    Friend WithEvents txtClave As New TextBox With {.Name = "txtClave", .Left = 100, .Top = 45, .Width = 150, .UseSystemPasswordChar = True}
    Friend WithEvents butAceptar As New Button With {.Name = "butAceptar", .Text = "Aceptar", .Left = 95, .Top = 80}
    ''' <summary>
    ''' As both the CancelButton and a DialogResult.Cancel button, Escape or a click closes the
    ''' dialog without running any handler here.
    ''' </summary>
    Friend WithEvents butCancelar As New Button With {.Name = "butCancelar", .Text = "Cancelar", .Left = 180, .Top = 80, .DialogResult = DialogResult.Cancel}
    Private ReadOnly lblMensaje As New Label With {.Left = 10, .Top = 112, .Width = 260, .ForeColor = Color.Red}

    Public Sub New()
        Text = "Ingreso al Sistema"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(280, 140)
        Controls.AddRange({New Label With {.Text = "Usuario", .Left = 10, .Top = 18}, txtUsuario,
                           New Label With {.Text = "Clave", .Left = 10, .Top = 48}, txtClave, butAceptar, butCancelar, lblMensaje})
        AcceptButton = butAceptar
        CancelButton = butCancelar
    End Sub

    Private Sub butAceptar_Click(sender As Object, e As EventArgs) Handles butAceptar.Click
        Dim nUsuario As Integer
        Dim dt As DataTable = Nothing
        ' Text that is not an integer skips the query, leaving dt Nothing, so it takes the same
        ' failure branch as a wrong password.
        If Integer.TryParse(txtUsuario.Text.Trim, nUsuario) Then
            ' Only the first returned row is read, for its Nombre.
            dt = LANNOVIA_CONEX.Consulta("SELECT Usuario, Nombre FROM Usuarios WHERE Usuario = @p0 AND Clave = @p1", nUsuario, txtClave.Text)
        End If
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            lblMensaje.Text = "Usuario o clave incorrectos."
            txtClave.Clear()
            Exit Sub
        End If
        MyGlobal.UserConnected = nUsuario
        MyGlobal.UserName = dt.Rows(0)("Nombre").ToString
        nLogin = True
        DialogResult = DialogResult.OK
    End Sub
End Class
