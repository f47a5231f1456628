' Stand-in for the SQL Server the program was written for, not available here: the database is a
' SQLite file opened through Mono.Data.Sqlite. The connection settings "server|user|password|base1|base2"
' name the database (base1); the file <base1>.db lives beside the program and, when missing, is made
' from the schema script Esquema.sql shipped there.
Imports Mono.Data.Sqlite

Namespace SqlServerStandIn
Public Class ServidorSQL
    Public Shared Function Abrir(cadena As String) As IDbConnection
        Dim partes = If(cadena, "").Split("|"c)
        If partes.Length < 4 OrElse partes(3).Trim() = "" Then
            Throw New ArgumentException("Cadena de conexión incompleta: se espera servidor|usuario|clave|base1|base2")
        End If
        Dim carpeta = AppDomain.CurrentDomain.BaseDirectory
        Dim archivo = IO.Path.Combine(carpeta, IO.Path.GetFileName(partes(3).Trim()) & ".db")
        Dim nueva = Not IO.File.Exists(archivo)
        Dim cn As New SqliteConnection("Data Source=" & archivo & ";Version=3")
        cn.Open()
        If nueva Then
            Try
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = IO.File.ReadAllText(IO.Path.Combine(carpeta, "Esquema.sql"))
                    cmd.ExecuteNonQuery()
                End Using
            Catch
                ' A half-made database is removed so the next start builds it again.
                cn.Dispose() : SqliteConnection.ClearAllPools() : IO.File.Delete(archivo)
                Throw
            End Try
        End If
        Return cn
    End Function
End Class
End Namespace
