''' <summary>
''' Steps of the start and of the company switch that the other parts call by these names.
''' </summary>
Partial Public Class MainWindows
    Inherits System.Windows.Forms.Form

    ''' <summary>Start of the window: connection, licence, login and company data.</summary>
    Private Sub EMPRESAS()
        Fq8k()
    End Sub

    ''' <summary>After a company switch: the company data of the new connection.</summary>
    Private Sub Leer_CONEXIONES()
        CargaDatosPrincipal()
    End Sub

    ''' <summary>Opens the new connection once, so a wrong database shows at once.</summary>
    Private Sub _eClsSql_Open()
        LANNOVIA_CONEX.Abrir().Close()
    End Sub

    Private Sub AbreSTClientes()
        Dim frm As New STClientes
        OpenChildForm(frm, frm.bAcceso)
    End Sub

    Private Sub AbreSTProductos()
        Dim frm As New STProductos
        OpenChildForm(frm, frm.bAcceso)
    End Sub
End Class
