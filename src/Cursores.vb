''' <summary>
''' Ctrl+F5 of the main window: lists the lines of cResul, one a row.
''' </summary>
Public Class Cursores
    Inherits Form

    Public cResul As New List(Of String)
    Private ReadOnly lstResul As New ListBox With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Cursores"
        Controls.Add(lstResul)
        AddHandler Shown, Sub() lstResul.DataSource = cResul
    End Sub
End Class
