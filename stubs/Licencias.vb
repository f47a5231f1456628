' Stand-in for the maker's licence server web service (wsLicencias), not available here. It refuses
' every request: ObtenerLicencia always throws, so no licence is ever handed out.
Namespace LicenciasStandIn
Public Class ServicioLicencias
    Public Function ObtenerLicencia(token As String) As Object
        Throw New System.Net.WebException("licence server refused")
    End Function
End Class
End Namespace
