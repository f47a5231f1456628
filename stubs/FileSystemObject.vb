' Stand-in for the COM class Scripting.FileSystemObject (Windows script runtime), not available here.
' CreateObject("Scripting.FileSystemObject") finds this class by its ProgId under Mono, as long as this
' assembly is already loaded (the program loads it at start through the other stand-ins).
Imports System.Runtime.InteropServices

Namespace Scripting
<ComVisible(True), ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    ' Like the COM original, fails when the file does not exist.
    Public Function GetFile(path As String) As Object
        If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("File not found", path)
        Return New ArchivoFSO(path)
    End Function
End Class

Public Class ArchivoFSO
    Private ReadOnly ruta As String
    Friend Sub New(ruta As String)
        Me.ruta = ruta
    End Sub
    Public ReadOnly Property DateLastModified As Date
        Get
            Return IO.File.GetLastWriteTime(ruta)
        End Get
    End Property
End Class
End Namespace
