Imports System.Reflection

''' <summary>
''' The program's connection to its database. The settings "server|user|password|base1|base2"
''' come from the XML settings file, an alias or the per-machine Datos.dll.config; every data class
''' runs its SQL through Consulta and Ejecuta, with the values as parameters @p0, @p1 ...
''' </summary>
Public Class LANNOVIA_CONEX
    Private Shared _cadena As String = ""

    Public Shared Property Cadena As String
        Get
            ' An empty value is loaded lazily from the XML "cadena" entry and decrypted; setting
            ' Cadena to an empty string makes the next read load it again.
            If String.IsNullOrEmpty(_cadena) Then _cadena = UFunc.UFunciones.Desencriptar(UFunc.UFunciones.LeeXML("cadena"))
            Return _cadena
        End Get
        Set(value As String)
            _cadena = value
        End Set
    End Property

    Public Shared Function Abrir() As IDbConnection
        Return SqlServerStandIn.ServidorSQL.Abrir(Cadena)
    End Function

    Private Shared Function Comando(cn As IDbConnection, sql As String, valores() As Object) As IDbCommand
        Dim cmd = cn.CreateCommand()
        cmd.CommandText = sql
        For i As Integer = 0 To valores.Length - 1
            Dim p = cmd.CreateParameter()
            p.ParameterName = "@p" & i
            p.Value = If(valores(i), DBNull.Value)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Public Shared Function Consulta(sql As String, ParamArray valores() As Object) As DataTable
        ' Each call opens its own connection, and Using disposes the reader, command and
        ' connection only after the table is fully read.
        Using cn = Abrir(), cmd = Comando(cn, sql, valores), rd = cmd.ExecuteReader()
            Dim dt As New DataTable
            For i = 0 To rd.FieldCount - 1
                ' Columns copy the reader's names and types, so an empty result still gives a
                ' table with its columns and zero rows.
                dt.Columns.Add(rd.GetName(i), rd.GetFieldType(i))
            Next
            While rd.Read()
                Dim fila(rd.FieldCount - 1) As Object
                ' GetValues fills the array in column order, matching the columns added above.
                rd.GetValues(fila)
                dt.Rows.Add(fila)
            End While
            Return dt
        End Using
    End Function

    Public Shared Function Ejecuta(sql As String, ParamArray valores() As Object) As Integer
        Using cn = Abrir(), cmd = Comando(cn, sql, valores)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Shared Function Escalar(sql As String, ParamArray valores() As Object) As Object
        Using cn = Abrir(), cmd = Comando(cn, sql, valores)
            ' ExecuteScalar returns the first column of the first row, or Nothing when there are
            ' no rows.
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>"0" when the connection opens, else the error text.</summary>
    Public Function nTestConexion(ByVal cConex As String) As String
        Try
            ' Tests the decrypted string without touching Cadena, closing the connection at once.
            SqlServerStandIn.ServidorSQL.Abrir(UFunc.UFunciones.Desencriptar(cConex)).Close()
            Return "0"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Public Sub nSobreEscribeConn(ByVal cConex As String)
        Cadena = UFunc.UFunciones.Desencriptar(cConex)
    End Sub

    ''' <summary>Takes the connection from MySetBase of the per-machine copy of Datos.dll.config.</summary>
    Public Sub nLeeCambioConexion()
        Dim mapa As New System.Configuration.ExeConfigurationFileMap
        ' The path depends on the current directory and ends with the machine name.
        mapa.ExeConfigFilename = IO.Directory.GetCurrentDirectory() & "\Datos.dll.config." & UFunc.UFunciones.ObtieneMachineName
        Dim conf = System.Configuration.ConfigurationManager.OpenMappedExeConfiguration(mapa, System.Configuration.ConfigurationUserLevel.None)
        Cadena = UFunc.UFunciones.Desencriptar(conf.AppSettings.Settings.Item("MySetBase").Value)
    End Sub

    ''' <summary>Registers every screen class of the program in the forms table.</summary>
    Public Sub nTabFormAUTO()
        For Each t In Assembly.GetExecutingAssembly().GetTypes()
            ' Only classes deriving from frmABM that the table lacks by Clase are added.
            If t.IsSubclassOf(GetType(frmABM)) AndAlso
               CInt(Escalar("SELECT COUNT(*) FROM Formularios WHERE Clase = @p0", t.Name)) = 0 Then
                ' The new Id is the largest Id plus 1, or 1 on an empty table, and the class name
                ' fills both Clase and NomForm.
                Ejecuta("INSERT INTO Formularios (Id, Clase, NomForm, formref) SELECT COALESCE(MAX(Id), 0) + 1, @p0, @p0, 0 FROM Formularios", t.Name)
            End If
        Next
    End Sub
End Class
