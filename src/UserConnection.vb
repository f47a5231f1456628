''' <summary>
''' One row of the settings table or of the forms list: the value V01 of a setting, or the screen
''' variant formref of a forms-list entry.
''' </summary>
Public Class UserConnection
    Public Property Id As Integer = 0
    Public Property V01 As String = ""
    Public Property formref As Integer = 0
End Class
