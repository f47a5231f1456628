''' <summary>
''' Connection dialog shown when no connection is saved: the server, user, password and the two
''' databases are saved, as both connections, in the program's XML settings file.
''' </summary>
Public Class frmConexion
    Inherits Form

    ''' <summary>
    ''' Builds a five-field dialog in code and, on save, writes one string, the result of Encriptar
    ''' over the joined fields, to two elements of an XML file in the program's base directory. The
    ''' order of this array fixes where each value sits in that string: server, user, password, base
    ''' 1, base 2. Closing any other way writes nothing.
    ''' </summary>
    Private ReadOnly aCampos As TextBox() = {New TextBox With {.Name = "txtServidor", .Text = ".\SQLExpress"}, New TextBox With {.Name = "txtUsuario", .Text = "sa"},
        New TextBox With {.Name = "txtClave", .UseSystemPasswordChar = True}, New TextBox With {.Name = "txtBase1", .Text = "UltraNET"}, New TextBox With {.Name = "txtBase2", .Text = "UltraNET"}}
    Friend WithEvents butGuardar As New Button With {.Name = "butGuardar", .Text = "Guardar", .Left = 110, .Top = 165}

    Public Sub New()
        Text = "Conexión"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(300, 200)
        Dim aTitulos = {"Servidor", "Usuario", "Clave", "Base 1", "Base 2"}
        For i = 0 To 4
            Controls.Add(New Label With {.Text = aTitulos(i), .Left = 10, .Top = 13 + i * 30})
            ' Rows step by 30 pixels, so the third field (Clave) gets its box at top 70 and its
            ' label at 73.
            aCampos(i).SetBounds(110, 10 + i * 30, 170, 20)
            Controls.Add(aCampos(i))
        Next
        Controls.Add(butGuardar)
    End Sub

    Private Sub butGuardar_Click(sender As Object, e As EventArgs) Handles butGuardar.Click
        ' Each value is trimmed and the five are joined with "|" in array order before Encriptar
        ' is applied.
        Dim cCadena As String = UFunc.UFunciones.Encriptar(String.Join("|", aCampos.Select(Function(t) t.Text.Trim)))
        Dim cArchivo = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "d3E5Yc.xml")
        Dim xml As New Xml.XmlDocument
        ' Loading an existing file keeps its other elements. Otherwise a new document with a
        ' configuracion root is started.
        If IO.File.Exists(cArchivo) Then xml.Load(cArchivo) Else xml.AppendChild(xml.CreateElement("configuracion"))
        For Each cClave In {"cadena", "cadenamig"}
            ' An existing child element is reused and a new one is appended only when missing, so
            ' saving again does not duplicate nodes. Both keys get the same string.
            Dim nodo = If(xml.DocumentElement(cClave), xml.DocumentElement.AppendChild(xml.CreateElement(cClave)))
            nodo.InnerText = cCadena
        Next
        xml.Save(cArchivo)
        DialogResult = DialogResult.OK
    End Sub
End Class
