' Data classes of the data-entry base form: layout rows and grid query of each screen, saved grid
' views, and the lists of its combos.
Public Module DesData
    ' One query result as the DataSet the form's callers read.
    Private Function Tabla(dt As DataTable) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        Return ds
    End Function

    Public Class dsFormulario

        ' Layout rows of form cFormNro at layout level cNivel.
        Public Function nArmaForm(ByVal cNivel As String, ByVal cFormNro As String) As DataSet
            Return Tabla(LANNOVIA_CONEX.Consulta("SELECT TipoControl, campo, label, orden, posleft, postop, poswidth, posheight, posmaxlen, ismascara, posalig, isreq, isreadonly, isclave, radvalor, leftlabel, page, ev_pre, ev_post FROM FormControles WHERE Nivel = @p0 AND IdForm = @p1 ORDER BY orden",
                                                 CInt(UFunc.UFunciones.Desencriptar(cNivel)), CInt(UFunc.UFunciones.Desencriptar(cFormNro))))
        End Function

        ' SELECT of the list grid of form cFormNro at layout level cNivel; "" when it has none.
        Public Function nArmaQueryGrilla(ByVal cNivel As String, ByVal cFormNro As String) As String
            Return CStr(If(LANNOVIA_CONEX.Escalar("SELECT Consulta FROM FormGrillas WHERE Nivel = @p0 AND IdForm = @p1",
                                                   CInt(UFunc.UFunciones.Desencriptar(cNivel)), CInt(UFunc.UFunciones.Desencriptar(cFormNro))), ""))
        End Function

        ' Table that the records of form nFormNro are saved to.
        Public Function nTablaABM(ByVal nFormNro As Integer) As String
            Return CStr(If(LANNOVIA_CONEX.Escalar("SELECT Tabla FROM FormGrillas WHERE IdForm = @p0 ORDER BY Nivel", nFormNro), ""))
        End Function

        ' Forms-table entry by number (nId) or, when cClase is given, by class name.
        Public Function nGet(ByVal nId As Integer, Optional ByVal cClase As String = "") As dtsFormulario
            Dim o As New dtsFormulario
            Dim dt = LANNOVIA_CONEX.Consulta("SELECT Id, Clase, NomForm, NroCue FROM Formularios WHERE Id = @p0 OR Clase = @p1", nId, cClase)
            If dt.Rows.Count > 0 Then
                o.Id = CInt(dt.Rows(0)("Id"))
                o.NroCue = CInt(If(IsDBNull(dt.Rows(0)("NroCue")), 0, dt.Rows(0)("NroCue")))
                o.name = dt.Rows(0)("Clase").ToString
                o.nomform = dt.Rows(0)("NomForm").ToString
            End If
            Return o
        End Function

        ' Whether user nUsuario may open form nFormNro; user 999 may open every form.
        Public Function nAcceso(ByVal nUsuario As Integer, ByVal nFormNro As Integer) As Boolean
            Return nUsuario = 999 OrElse CInt(LANNOVIA_CONEX.Escalar("SELECT COUNT(*) FROM Accesos WHERE Usuario = @p0 AND IdForm = @p1 AND cName = '' AND Permiso = 1", nUsuario, nFormNro)) > 0
        End Function
    End Class

    Public Class dsVistas
        ' Number of the form key, made on first use.
        Public Function nObtieneValorLLaveForm(ByVal cLlave As String) As Integer
            LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO VistasLlave (Llave) VALUES (@p0)", cLlave)
            Return CInt(LANNOVIA_CONEX.Escalar("SELECT Id FROM VistasLlave WHERE Llave = @p0", cLlave))
        End Function

        ' View header of form nIdForm for the user (Id 0 when there is none, unless bCrear).
        Public Function nObtieneCabecera(ByVal nIdForm As Integer, ByVal nUsuario As Integer, ByVal bCrear As Boolean) As dtsVistaCab
            Dim sql = "SELECT Id FROM VistasCab WHERE IdForm = @p0 AND Usuario = @p1"
            Dim o = LANNOVIA_CONEX.Escalar(sql, nIdForm, nUsuario)
            If o Is Nothing AndAlso bCrear Then
                LANNOVIA_CONEX.Ejecuta("INSERT INTO VistasCab (IdForm, Usuario) VALUES (@p0, @p1)", nIdForm, nUsuario)
                o = LANNOVIA_CONEX.Escalar(sql, nIdForm, nUsuario)
            End If
            Return New dtsVistaCab With {.Id = CInt(If(o, 0)), .IdForm = nIdForm}
        End Function

        Public Function nObtieneCuerpoVista(ByVal nIdCab As Long) As List(Of Object)
            Dim l As New List(Of Object)
            For Each r As DataRow In LANNOVIA_CONEX.Consulta("SELECT IdCab, Columna, Orden, OrdenInicial, Visible FROM VistasCue WHERE IdCab = @p0 ORDER BY Orden", nIdCab).Rows
                l.Add(New dtsVistaCue With {.IdCab = CLng(r("IdCab")), .Columna = r("Columna").ToString, .Orden = CInt(r("Orden")), .OrdenInicial = CInt(r("OrdenInicial")), .Visible = CInt(r("Visible")) <> 0})
            Next
            Return l
        End Function

        ' Stores one column of a view; "0" when done.
        Public Function nAlt(ByVal oCue As Object, ByVal nUsuario As Integer, ByVal nIdForm As Long) As String
            LANNOVIA_CONEX.Ejecuta("INSERT INTO VistasCue (IdCab, Columna, Orden, OrdenInicial, Visible) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                   oCue.IdCab, oCue.Columna, oCue.Orden, oCue.OrdenInicial, If(oCue.Visible, 1, 0))
            Return "0"
        End Function

        ' Stores the order and visibility of the grid's columns, given in the grid's own order; a column
        ' stored for the first time keeps that place as its initial order.
        Public Function nGuardaCuerpoVista(ByVal lColumnas As List(Of Object), ByVal nUsuario As Integer, ByVal nIdForm As Long) As String
            For i = 0 To lColumnas.Count - 1
                Dim c = lColumnas(i)
                If LANNOVIA_CONEX.Ejecuta("UPDATE VistasCue SET Orden = @p2, Visible = @p3 WHERE IdCab = @p0 AND Columna = @p1", c.IdCab, c.Columna, c.Orden, If(c.Visible, 1, 0)) = 0 Then
                    c.OrdenInicial = i
                    nAlt(c, nUsuario, nIdForm)
                End If
            Next
            Return "0"
        End Function
    End Class

    ' Lists of the combos filled by frmABM.LlenarCombo.
    Public Class dsCombos
        Private Shared Function Lista(sql As String, ParamArray valores() As Object) As DataSet
            Return Tabla(LANNOVIA_CONEX.Consulta(sql, valores))
        End Function

        Public Function nSelectCtasxProveedor(ByVal cModulo As String) As DataSet
            Return Lista("SELECT CtaInterna, Descripcion FROM CtasContables ORDER BY Descripcion")
        End Function

        Public Function nSelectCOMBOClieProv(ByVal cFiltro As String, ByVal cModulo As String) As DataSet
            Return Lista("SELECT Codigo, Denominacion FROM ClieProv WHERE Denominacion LIKE @p0 ORDER BY Denominacion", cFiltro & "%")
        End Function

        Public Function nSelectByDesc(ByVal cCampo As String, ByVal cModulo As String) As DataSet
            Return Lista("SELECT DISTINCT " & cCampo & " FROM PerFiscales ORDER BY 1 DESC")
        End Function

        ' Concepts of the module's type: "conceptoajtes" and "conceptoajinv" screens pass their own.
        Public Function nSelectByTipo(ByVal cModulo As String) As DataSet
            Return Lista("SELECT Codigo, Detalle FROM Conceptos WHERE Tipo = @p0 ORDER BY Detalle", cModulo)
        End Function

        Public Function nSelectImagen(ByVal cModulo As String) As DataSet
            Return Lista("SELECT Id, Nombre FROM Imagenes ORDER BY Nombre")
        End Function

        Public Function nSelectPtoVenta(ByVal cModulo As String) As DataSet
            Return Lista("SELECT PtoVta, Descripcion FROM PtosVenta ORDER BY PtoVta")
        End Function

        ' Tariff headers with the caller's column list.
        Public Function nSelect(ByVal cCampos As String) As DataSet
            Return Lista("SELECT " & cCampos & " FROM TarifasCab")
        End Function

        Public Function nSelectEntidades(ByVal cFiltro As String, ByVal cTabla As String, ByVal cCampos As String, ByVal cWhere As String, ByVal cOrden As String) As DataSet
            Return Lista("SELECT " & cCampos & " FROM " & cTabla)
        End Function
    End Class
End Module
