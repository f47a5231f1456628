' Stand-in for the maker's utility library UFunc (class UFunciones), not available here. Written from
' its callers in src/. The maker's cipher is not to be had, so Encriptar, Desencriptar and
' DesEncriptaLicencia give back what they get.
Namespace UFunc
Public Class UFunciones
    ' Reads <configuracion><clave>...</clave></configuracion> from d3E5Yc.xml beside the program;
    ' "" when the file or the key is missing.
    Public Shared Function LeeXML(clave As String) As String
        Dim archivo = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "d3E5Yc.xml")
        If Not IO.File.Exists(archivo) Then Return ""
        Dim doc As New Xml.XmlDocument()
        doc.Load(archivo)
        Dim nodo = doc.DocumentElement?.Item(clave)
        Return If(nodo Is Nothing, "", nodo.InnerText)
    End Function

    Public Shared Function Encriptar(x As Object) As String
        Return Convert.ToString(x)
    End Function

    Public Shared Function Desencriptar(x As Object) As String
        Return Convert.ToString(x)
    End Function

    Public Shared Function DesEncriptaLicencia(x As Object) As Object
        Return x
    End Function

    Public Shared Function ObtieneMachineName() As String
        Return Environment.MachineName
    End Function
End Class
End Namespace
