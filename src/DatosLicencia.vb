''' <summary>
''' A row of table ParamCripto: the protected parameters (licence date, edition, token ...), kept
''' as the cipher of UFunc leaves them and looked up by the ciphered number.
''' </summary>
Public Class cParamCripto
    Public Property Clave As String = ""
    Public Property glytdfq As String = ""
    Public Property vfdpokhg As String = ""
    Public Property oifgvbwt As String = ""

    Public Function nGet(ByVal cClave As String) As cParamCripto
        Dim o = cDatos.Leer(Of cParamCripto)("SELECT * FROM ParamCripto WHERE Clave = @p0", cClave)
        o.Clave = cClave
        Return o
    End Function

    Public Function nMod(ByVal o As cParamCripto, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        If cDatos.Contar("SELECT COUNT(*) FROM ParamCripto WHERE Clave = @p0", o.Clave) = 0 Then Return cDatos.Grabar("ParamCripto", "", o, True)
        Return cDatos.Grabar("ParamCripto", "Clave", o, False)
    End Function
End Class

''' <summary>The date of the database server.</summary>
Public Class cServidor
    Public Function nObTieneFechaCAB() As Date
        Return CDate(LANNOVIA_CONEX.Escalar("SELECT date('now')"))
    End Function
End Class

''' <summary>The company data last taken from the licence, one row per operative number.</summary>
Public Class cAuditEmpresa
    Public Property EmpOperatoria As Long = 0
    Public Property Denominacion As String = ""
    Public Property NroCUIT As String = ""
    Public Property CondIVA As Integer = 0
    Public Property PorIVA1 As Decimal = 0

    Public Function nAlt(ByVal o As cAuditEmpresa, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("EmpresasAuditoria", "", o, True)
    End Function

    Public Function nMod(ByVal o As cAuditEmpresa, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("EmpresasAuditoria", "EmpOperatoria", o, False)
    End Function
End Class

''' <summary>The electronic-invoicing web services (table ServiciosWeb) and the CUIT they use.</summary>
Public Class cServiciosWeb
    Public Function nActualizaCUITWS(ByVal cCUIT As String, ByRef cDesc As String) As String
        Try
            cDesc = LANNOVIA_CONEX.Ejecuta("UPDATE ServiciosWeb SET NroCUIT = @p0", cCUIT) & " servicios"
            Return "0"
        Catch ex As Exception
            cDesc = ex.Message
            Return ex.Message
        End Try
    End Function
End Class

''' <summary>The sessions log (table LogSesiones).</summary>
Public Class cLogSesion
    Public Function nBajaxNullMachineName() As String
        LANNOVIA_CONEX.Ejecuta("DELETE FROM LogSesiones WHERE MachineName IS NULL OR MachineName = ''")
        Return "0"
    End Function
End Class

''' <summary>
''' The notice shown after login. The bar-code service it checked is not part of this program, so
''' the check finds nothing to do and the notice closes as soon as it is shown.
''' </summary>
Public Class fAvisoInicio
    Inherits Form

    Public Sub ControlCodBarAPI()
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        Close()
    End Sub
End Class
