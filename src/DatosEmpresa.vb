''' <summary>A row of table Empresas: the company's data, its tax data and its default accounts.</summary>
Public Class cDataEmpresa
    Public Property Id As Integer = 0
    Public Property Denominacion As String = ""
    Public Property Valor As Integer = 0
    Public Property Reproc As Boolean = False
    Public Property CancelaFicha As Boolean = False
    Public Property NroEmpresa As Integer = 0
    Public Property CondIVA As Integer = 0
    Public Property NroCUIT As String = ""
    Public Property PorIVA1 As Decimal = 0
    Public Property FechaSistema As Date
    Public Property EmpOperatoria As Long = 0
    Public Property IDWSFE As Integer = 0
    Public Property IDWSFEBonos As Integer = 0
    Public Property MultiCUIT As Long = 0
    Public Property EmpSoporte As Integer = 0
    Public Property CtaDEU As Integer = 0
    Public Property CtaPRO As Integer = 0
    Public Property CtaGAS As Integer = 0
    Public Property Moneda As String = ""
    Public Property Cliente As String = ""
End Class

Public Class cEmpresa
    Public Function nGet(ByVal nId As Integer) As cDataEmpresa
        Return cDatos.Leer(Of cDataEmpresa)("SELECT * FROM Empresas WHERE Id = @p0", nId)
    End Function

    ''' <summary>The company with that operative number; cBase gets the database now in use.</summary>
    Public Function nGet(ByVal nEmpOperatoria As Long, ByRef cBase As String) As cDataEmpresa
        cBase = (LANNOVIA_CONEX.Cadena & "||||").Split("|"c)(3)
        Return cDatos.Leer(Of cDataEmpresa)("SELECT * FROM Empresas WHERE EmpOperatoria = @p0", nEmpOperatoria)
    End Function

    Public Function nMod(ByVal o As cDataEmpresa, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("Empresas", "Id", o, False)
    End Function
End Class

''' <summary>A row of table Entornos: a company database (Base1, Base2) this machine can work on.</summary>
Public Class cEntorno
    Public Property Id As Integer = 0
    Public Property MachineName As String = ""
    Public Property Detalle As String = ""
    Public Property Base1 As String = ""
    Public Property Base2 As String = ""
    Public Property Seleccionado As Boolean = False
End Class

''' <summary>
''' The environments of each machine. Rows with an empty MachineName are the shared list that
''' every machine receives a copy of.
''' </summary>
Public Class cEntornos
    Public Function nAlt(ByVal o As cEntorno, ByVal nUsuario As Integer, ByVal nEmpresa As Integer) As String
        Return cDatos.Grabar("Entornos", "", o, True)
    End Function

    Public Sub nGeneraEntradasEntornoMultiCUIT()
        LANNOVIA_CONEX.Ejecuta("INSERT INTO Entornos (Id, MachineName, Detalle, Base1, Base2, Seleccionado) " &
            "SELECT Id, @p0, Detalle, Base1, Base2, 0 FROM Entornos e WHERE MachineName = '' AND NOT EXISTS " &
            "(SELECT 1 FROM Entornos WHERE Id = e.Id AND MachineName = @p0)", MyGlobal.MachineNAME)
    End Sub

    Public Function nCountTotalFilas() As Integer
        Return cDatos.Contar("SELECT COUNT(*) FROM Entornos WHERE MachineName = @p0", MyGlobal.MachineNAME)
    End Function

    Public Function nGetByIdSeleccionado(ByVal cMachine As String) As cEntorno
        Return cDatos.Leer(Of cEntorno)("SELECT * FROM Entornos WHERE MachineName = @p0 AND Seleccionado = 1", cMachine)
    End Function

    Public Function nLista() As List(Of cEntorno)
        Return cDatos.Lista(Of cEntorno)("SELECT * FROM Entornos WHERE MachineName = @p0 ORDER BY Id", MyGlobal.MachineNAME)
    End Function

    ''' <summary>Saves the row; with bUnico a selected row leaves no other row of its machine selected.</summary>
    Public Function nMod(ByVal o As cEntorno, ByVal nUsuario As Integer, ByVal nEmpresa As Integer, Optional ByVal bUnico As Boolean = False) As String
        If bUnico And o.Seleccionado Then LANNOVIA_CONEX.Ejecuta("UPDATE Entornos SET Seleccionado = 0 WHERE MachineName = @p0", o.MachineName)
        Return cDatos.Grabar("Entornos", "Id,MachineName", o, False)
    End Function
End Class

''' <summary>The company chooser: lists this machine's environments; eReteConn is the one taken.</summary>
Public Class eCnLogin
    Inherits Form
    Public Property bAcceso As Boolean = True
    Public Property eReteConn As New cEntorno
    Private WithEvents lstEntornos As New ListBox With {.Dock = DockStyle.Fill, .Name = "lstEntornos"}
    Private WithEvents btnAceptar As New Button With {.Dock = DockStyle.Bottom, .Name = "btnAceptar", .Text = "Aceptar"}

    Public Sub New()
        Text = "Empresas"
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(360, 240)
        lstEntornos.DisplayMember = "Detalle"
        lstEntornos.DataSource = New cEntornos().nLista()
        Controls.Add(lstEntornos)
        Controls.Add(btnAceptar)
        AcceptButton = btnAceptar
    End Sub

    Private Sub Elegir() Handles btnAceptar.Click, lstEntornos.DoubleClick
        If lstEntornos.SelectedItem IsNot Nothing Then eReteConn = lstEntornos.SelectedItem
        DialogResult = DialogResult.OK
    End Sub
End Class
