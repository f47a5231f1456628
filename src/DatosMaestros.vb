''' <summary>Record 1 of ParamGenerales: GenData (defaults already seeded) and the data Valor.</summary>
Public Class cParamGeneral
    Public Property Id As Integer = 0
    Public Property GenData As Boolean = False
    Public Property Valor As Integer = 0
End Class

''' <summary>
''' A row of table Maestros, the simple master tables in one: branch, deposit, currency, zone or
''' counter, unit, cash box and point of sale. The kind (Tipo) follows from the fields it carries.
''' </summary>
Public Class cMaestro
    Public Property Codigo As String = ""
    Public Property Descripcion As String = ""
    Public Property Sucursal As String = ""
    Public Property PtoVtaGral As Integer = 0
    Public Property PtoVta As String = ""
    Public Property Activo As Boolean = False
    Public Property Activa As Integer = 0
    Public Property Local As Boolean = False
    Public Property Simbolo As String = ""
    Public Property ValorEntero As Integer = 0
    Public Property ValorDec As Integer = 0
    Public Property Mascara As String = ""
    Public Property Usuario As Integer = 0
    Public Property NoFiscal As Boolean = False
    Public Property Empresa As Long = 0

    Public ReadOnly Property Tipo As String
        Get
            If PtoVta <> "" Then Return "PVT"
            If PtoVtaGral <> 0 Then Return "SUC"
            If Mascara <> "" Then Return "UNI"
            If Simbolo <> "" Then Return "MON"
            If Usuario <> 0 Then Return "CAJ"
            If Sucursal <> "" Then Return "DEP"
            Return "GEN"
        End Get
    End Property
End Class

''' <summary>General parameters (record 1) and the simple master tables (Maestros).</summary>
Public Class cMaestros
    Private Shared ReadOnly Tipos() As String = {"SUC", "DEP", "MON", "GEN", "UNI", "CAJ", "PVT"}

    Public Function nGet(ByVal nId As Integer) As cParamGeneral
        Return cDatos.Leer(Of cParamGeneral)("SELECT * FROM ParamGenerales WHERE Id = @p0", nId)
    End Function

    Public Function nMod(ByVal o As cParamGeneral, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("ParamGenerales", "Id", o, False)
    End Function

    ''' <summary>All master rows, of every kind.</summary>
    Public Function nCountSinParam() As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM Maestros")
    End Function

    ''' <summary>
    ''' The seeding asks before it fills the record, so the kind is not known here: a code counts as
    ''' present once every kind holds it, and the key (Tipo, Codigo) refuses a second row of a kind.
    ''' </summary>
    Public Function nCount(ByVal cCodigo As String, Optional ByVal nEmpresa As Long = -1) As Integer
        Return Tipos.Min(Function(t) cDatos.Contar("SELECT COUNT(*) FROM Maestros WHERE Tipo = @p0 AND Codigo = @p1 AND (@p2 < 0 OR Empresa = @p2)", t, cCodigo, nEmpresa))
    End Function

    Public Function nAlt(ByVal o As cMaestro, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        If o.PtoVta <> "" Then
            o.Codigo = o.PtoVta
            o.Empresa = New cEmpresa().nGet(1).EmpOperatoria
        End If
        Return cDatos.Grabar("Maestros", "", o, True)
    End Function
End Class

''' <summary>An account of the chart of accounts (PlanCuentas).</summary>
Public Class cPlanCuenta
    Public Property CtaInterna As Integer = 0
    Public Property CtaSegmento As String = ""
    Public Property Descripcion As String = ""
End Class

Public Class cPlanCuentas
    Public Function nfListaCuentas() As List(Of cPlanCuenta)
        Return cDatos.Lista(Of cPlanCuenta)("SELECT * FROM PlanCuentas ORDER BY CtaSegmento")
    End Function

    Public Function nGetByCtaSegmento(ByVal cSegmento As String) As cPlanCuenta
        Return cDatos.Leer(Of cPlanCuenta)("SELECT * FROM PlanCuentas WHERE CtaSegmento = @p0", cSegmento)
    End Function
End Class

''' <summary>A tax rate (Alicuotas): whether it is used, the rate, the AFIP code and its accounts.</summary>
Public Class cAlicuota
    Public Property Id As Integer = 0
    Public Property Descripcion As String = ""
    Public Property Activo As Boolean = False
    Public Property CalculaIVA As Boolean = False
    Public Property PorIVA As Decimal = 0
    Public Property CodAFIP As Integer = 0
    Public Property CtaDebFiscal As Integer = 0
    Public Property CtaCredFiscal As Integer = 0
End Class

''' <summary>A user (Usuarios).</summary>
Public Class cDataUsuario
    Public Property Usuario As Integer = 0
    Public Property Nombre As String = ""
    Public Property Clave As String = ""
    Public Property ValorSkin As String = "0"
    Public Property TopeDto1 As Decimal = 0
    Public Property TopeDto2 As Decimal = 0
    Public Property Liberador As Boolean = False
    Public Property Sucursal As String = ""
    Public Property Deposito As String = ""
    Public Property PtoVtaSug As Integer = 0
    Public Property PtoVtaX As Integer = 0
    Public Property ModPrecios As Integer = 0
    Public Property SoloUnitario As Boolean = False
    Public Property ModDtos As Boolean = False
    Public Property ModListaPrecio As Boolean = False
    Public Property VueltoContado As Boolean = False
End Class

''' <summary>
''' Settings, tax rates and users. nGet(id, user) and nGetParam give a setting (UserConnection);
''' nGet(id) gives the tax rate with that Id, or else the user with that number. nMod saves any
''' of the three; nAlt adds a user.
''' </summary>
Public Class cParametros
    Public Function nGet(ByVal nId As Integer, Optional ByVal nUsuario As Integer = -1) As Object
        If nUsuario >= 0 Then Return Funciones.GetParam(nId, nUsuario)
        If cDatos.Contar("SELECT COUNT(*) FROM Alicuotas WHERE Id = @p0", nId) > 0 Then
            Return cDatos.Leer(Of cAlicuota)("SELECT * FROM Alicuotas WHERE Id = @p0", nId)
        End If
        Return cDatos.Leer(Of cDataUsuario)("SELECT * FROM Usuarios WHERE Usuario = @p0", nId)
    End Function

    Public Function nGetParam(ByVal nId As Integer, Optional ByVal nUsuario As Integer = -1) As UserConnection
        Return Funciones.GetParam(nId, If(nUsuario < 0, MyGlobal.UserConnected, nUsuario))
    End Function

    ''' <summary>A setting is saved as the given user's own value.</summary>
    Public Function nMod(ByVal o As Object, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        If TypeOf o Is cAlicuota Then Return cDatos.Grabar("Alicuotas", "Id", o, False)
        If TypeOf o Is cDataUsuario Then Return cDatos.Grabar("Usuarios", "Usuario", o, False)
        Try
            LANNOVIA_CONEX.Ejecuta("INSERT OR REPLACE INTO Parametros (Id, Usuario, V01) VALUES (@p0, @p1, @p2)", o.Id, nUsuario, o.V01)
            Return "0"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Function nAlt(ByVal o As cDataUsuario, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("Usuarios", "", o, True)
    End Function

    ''' <summary>Gives every user the cash payment methods (EFECaja).</summary>
    Public Function nActualizaMCPxUsuarioEFE() As String
        LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO MCPxUsuario (Usuario, Codigo) SELECT u.Usuario, m.Codigo FROM Usuarios u, MediosPago m WHERE m.EFECaja = 1")
        Return "0"
    End Function
End Class

''' <summary>A sale condition (CondicionesVenta).</summary>
Public Class cCondicionVenta
    Public Property Codigo As String = ""
    Public Property Descripcion As String = ""
    Public Property CtaCompra As Integer = 0
    Public Property CtaCostoVta As Integer = 0
    Public Property CtaInventario As Integer = 0
    Public Property CtaVenta As Integer = 0
End Class

Public Class cCondicionesVenta
    Public Function nCount(ByVal cCodigo As String) As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM CondicionesVenta WHERE Codigo = @p0", cCodigo)
    End Function

    Public Function nAlt(ByVal o As cCondicionVenta, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("CondicionesVenta", "", o, True)
    End Function
End Class

''' <summary>A customer or supplier account (Cuentas, TipoCta CLI or PRO).</summary>
Public Class cDataCuenta
    Public Property Codigo As String = ""
    Public Property Apellido As String = ""
    Public Property Direccion As String = ""
    Public Property CodPostal As Integer = 0
    Public Property Localidad As String = ""
    Public Property Provincia As String = ""
    Public Property Pais As String = ""
    Public Property Telefono01 As String = ""
    Public Property CondIVA As Integer = 0
    Public Property NroCUIT As String = ""
    Public Property Activo As Integer = 0
    Public Property Zona As String = ""
    Public Property Linea As String = ""
    Public Property ListaPrecio As Integer = 0
    Public Property CondVenta As String = ""
    Public Property DiasPlazo As Integer = 0
    Public Property TipoCta As String = ""
    Public Property ProvGastos As Boolean = False
    Public Property GastoCaja As Boolean = False
    Public Property CodAFIPCL As Integer = 0
    Public Property TipoCLI As Integer = 0
    Public Property CliMatriz As String = ""
    Public Property FecAlta As String = ""

    Public Sub GeneraPermisosxUsuario(ByVal nVersion As Integer)
        Dim oMiscellaneo As New cMiscellaneous()
        oMiscellaneo.GeneraPermisosxUsuario(nVersion)
    End Sub
End Class

Public Class cCuentas
    Public Function nCount(ByVal cCodigo As String) As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM Cuentas WHERE Codigo = @p0", cCodigo)
    End Function

    Public Function nAlt(ByVal o As cDataCuenta, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("Cuentas", "", o, True)
    End Function

    ''' <summary>Gives every user without one a cash box of their own, coded by the user number.</summary>
    Public Function nGeneraCajaxUsuario() As String
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Maestros (Tipo, Codigo, Descripcion, Sucursal, Usuario, Activa, Activo) " &
            "SELECT 'CAJ', printf('%03d', Usuario), 'CAJA ' || Nombre, Sucursal, Usuario, 1, 1 FROM Usuarios u " &
            "WHERE NOT EXISTS (SELECT 1 FROM Maestros WHERE Tipo = 'CAJ' AND Usuario = u.Usuario)")
        Return "0"
    End Function
End Class

''' <summary>A billing item (Productos).</summary>
Public Class cProducto
    Public Property Codigo As String = ""
    Public Property Descripcion As String = ""
    Public Property CalculaIVA As Boolean = False
    Public Property PorIVA1 As Decimal = 0
    Public Property CodAFIP As Integer = 0
    Public Property Activo As Boolean = False
    Public Property Inventariable As Boolean = False
    Public Property Moneda As String = ""
    Public Property Categoria As String = ""
    Public Property CtaInventario As Integer = 0
    Public Property CtaCompra As Integer = 0
    Public Property CtaCostoVta As Integer = 0
    Public Property CtaVenta As Integer = 0
    Public Property FecAlta As String = ""
End Class

Public Class cProductos
    Public Function nCount(ByVal cCodigo As String) As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM Productos WHERE Codigo = @p0", cCodigo)
    End Function

    ''' <summary>The seeded items carry no supplier codes or bar codes, so the two counts are not used.</summary>
    Public Function nAlt(ByVal o As cProducto, ByVal nUsuario As Integer, ByVal nEmpresa As Integer,
                         Optional ByVal nVecesCodProv As Integer = 0, Optional ByVal nVecesCodBarra As Integer = 0) As String
        Return cDatos.Grabar("Productos", "", o, True)
    End Function
End Class

''' <summary>A product category with its default accounts (Categorias).</summary>
Public Class cCategoria
    Public Property Codigo As String = ""
    Public Property Descripcion As String = ""
    Public Property CtaInventario As Integer = 0
    Public Property CtaCompra As Integer = 0
    Public Property CtaCostoVta As Integer = 0
    Public Property CtaVenta As Integer = 0
End Class

Public Class cCategorias
    Public Function nGet(ByVal cCodigo As String) As cCategoria
        Return cDatos.Leer(Of cCategoria)("SELECT * FROM Categorias WHERE Codigo = @p0", cCodigo)
    End Function
End Class

''' <summary>A payment method (MediosPago).</summary>
Public Class cMedioPago
    Public Property Codigo As String = ""
    Public Property Descripcion As String = ""
    Public Property TipoMCP As String = ""
    Public Property CtaCon As Integer = 0
    Public Property MaeCaja As String = ""
    Public Property Activo As Boolean = False
    Public Property EFECaja As Boolean = False
End Class

Public Class cMediosPago
    Public Function nCount(ByVal cCodigo As String) As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM MediosPago WHERE Codigo = @p0", cCodigo)
    End Function

    Public Function nAlt(ByVal o As cMedioPago, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("MediosPago", "", o, True)
    End Function
End Class

''' <summary>Document numerators per user (Numeradores) and the zero-instalment surcharge.</summary>
Public Class cNumeradores
    Public Function nGeneraNumeradores(ByVal nUsuario As Integer, ByVal nCantidad As Integer) As String
        For n = 1 To nCantidad
            LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO Numeradores (Usuario, Id, Numero) VALUES (@p0, @p1, 0)", nUsuario, n)
        Next
        Return "0"
    End Function

    Public Function nGeneraRecargoCuotaCero() As String
        LANNOVIA_CONEX.Ejecuta("INSERT OR IGNORE INTO RecargosCuotas (Cuotas, Recargo) VALUES (0, 0)")
        Return "0"
    End Function
End Class

''' <summary>Import of the postal codes spreadsheet; no spreadsheet reader is part of this program.</summary>
Public Class frmImportaCodPostal
    Inherits Form
End Class

''' <summary>Import of the chart of accounts spreadsheet; no spreadsheet reader is part of this program.</summary>
Public Class frmImportaPlanCuentas
    Inherits Form
End Class
