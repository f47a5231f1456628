''' <summary>
''' Values of the session shared by every screen: the connected user, the edition, the licence
''' state, the working date and the colours of the editors.
''' </summary>
Public Module MyGlobal
    Public UserConnected As Integer = 0
    Public UserName As String = ""
    Public Version As Integer = 0
    Public Licencia As Boolean = False
    Public FechaLicencia As String = ""
    Public DiasLicencia As Integer = 0
    Public FechaTrabajo As String = ""
    Public EmpresaUNI As Integer = 1
    Public EmpresaDET As String = ""
    Public eGLOEmpresa As Object
    Public winWidth As Integer = 0
    Public winHeight As Integer = 0
    Public CancelaEXE As Boolean = False
    Public MachineNAME As String = UFunc.UFunciones.ObtieneMachineName
    Public ColorFocus As Color = Color.LightYellow
    Public ColorReadOnlyFore As Color = Color.DimGray
    Public ColorReadOnlyBack As Color = Color.Gainsboro
End Module
