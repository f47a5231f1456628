''' <summary>
''' The ribbon pages of the add-ons. A page is built, and blnOk set, only when its add-on is enabled
''' in table AddOns; the main window adds the page and joins its items.
''' </summary>
Public Class cRibAddOns
    Public Sub ObtieneRibServTecnico(ByRef blnOk As Boolean, ByRef oPagina As Object, ByVal frm As Form)
        If Not Habilitado("ServTecnico", blnOk) Then Return
        Dim oGrupo As New DevExpress.XtraBars.Ribbon.RibbonPageGroup("Diagnósticos") With {.Name = "GruSTDiagnosticos"}
        oGrupo.ItemLinks.Add(New BarButtonItem With {.Name = "ButSTClientes", .Caption = "Clientes"})
        oGrupo.ItemLinks.Add(New BarButtonItem With {.Name = "ButSTProductos", .Caption = "Productos"})
        oGrupo.ItemLinks.Add(New BarButtonItem With {.Name = "ButSTBienes", .Caption = "Bienes"})
        Dim oPag As New DevExpress.XtraBars.Ribbon.RibbonPage("Servicio Técnico") With {.Name = "pagServTecnico"}
        oPag.Groups.Add(oGrupo)
        oPagina = oPag
    End Sub

    Public Sub ObtieneRibTiendaNube(ByRef blnOk As Boolean, ByRef oPagina As Object, ByVal frm As Form)
        If Habilitado("TiendaNube", blnOk) Then oPagina = New DevExpress.XtraBars.Ribbon.RibbonPage("Tienda Nube") With {.Name = "pagTiendaNube"}
    End Sub

    Public Sub ObtieneRibWebMayorista(ByRef blnOk As Boolean, ByRef oPagina As Object, ByVal frm As Form)
        If Habilitado("WebMayorista", blnOk) Then oPagina = New DevExpress.XtraBars.Ribbon.RibbonPage("Web Mayorista") With {.Name = "pagWebMayorista"}
    End Sub

    Public Sub ObtieneRibSalesForce(ByRef blnOk As Boolean, ByRef oPagina As Object, ByVal frm As Form)
        If Habilitado("SalesForce", blnOk) Then oPagina = New DevExpress.XtraBars.Ribbon.RibbonPage("SalesForce") With {.Name = "pagSalesForce"}
    End Sub

    Private Function Habilitado(ByVal cCodigo As String, ByRef blnOk As Boolean) As Boolean
        blnOk = cDatos.Contar("SELECT COUNT(*) FROM AddOns WHERE Codigo = @p0 AND Habilitado = 1", cCodigo) > 0
        Return blnOk
    End Function
End Class

''' <summary>An accounting period (Periodos); nAlt opens it once.</summary>
Public Class cPeriodo
    Public Property Anio As Integer = 0
    Public Property Mes As Integer = 0

    Public Function nAlt(ByVal o As cPeriodo, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO Periodos (Anio, Mes) VALUES (@p0, @p1)", o.Anio, o.Mes)
        Return "0"
    End Function
End Class

''' <summary>Exchange rates (Cotizaciones): the day gets each currency's last rate.</summary>
Public Class cCotizaciones
    Public Function nGeneraCotizacion(ByVal cFecha As String) As String
        LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO Cotizaciones (Fecha, Moneda, Cotizacion) SELECT @p0, Moneda, Cotizacion " &
            "FROM Cotizaciones c WHERE rowid = (SELECT MAX(rowid) FROM Cotizaciones WHERE Moneda = c.Moneda)", cFecha)
        Return "0"
    End Function
End Class

''' <summary>Bank transfers: this program keeps no bank accounts, so there is nothing to check.</summary>
Public Class cBancos
    Public Function nControlTRFBanco_Disponibles() As String
        Return "0"
    End Function
End Class

''' <summary>The costing master (Costeo): every stock item has a cost row.</summary>
Public Class cCosteo
    Public Function nActualizaMestroCosteo() As String
        Try
            LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO Costeo (Codigo, Costo) SELECT Codigo, 0 FROM Productos WHERE Inventariable = 1")
            Return "0"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Class
