Imports System.Reflection

''' <summary>
''' Helpers of the tests: a fresh database, answers to the modal dialogs the program opens, and
''' access to the main window's private steps.
''' </summary>
Public Module Prueba
    Private Const Todo As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>Mensajes shown by message boxes since the last NuevaBase.</summary>
    Public Mensajes As New List(Of String)

    ''' <summary>The next open of the database makes it again from the schema.</summary>
    Public Sub NuevaBase()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Dispose()
        Next
        IO.File.Delete(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UltraNET.db"))
        LANNOVIA_CONEX.Cadena = ""
        MyGlobal.UserConnected = 0
        MyGlobal.Licencia = False
        Mensajes.Clear()
    End Sub

    ''' <summary>
    ''' Runs accion on the first shown form whose type is cTipo; every message box met meanwhile
    ''' is noted in Mensajes and closed.
    ''' </summary>
    Public Sub AlAbrir(ByVal cTipo As String, ByVal accion As Action(Of Form))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                   If Not f.Visible Then Continue For
                                   If f.GetType.Name = "MessageBoxForm" Then
                                       Dim campo = f.GetType.GetField("msgbox_text", Todo)
                                       Mensajes.Add(If(campo Is Nothing, f.Text, CStr(campo.GetValue(f))))
                                       f.Close()
                                   ElseIf f.GetType.Name = cTipo Then
                                       t.Stop()
                                       accion(f)
                                       t.Dispose()
                                       Exit Sub
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Closes every message box that shows, noting its text.</summary>
    Public Sub CierraMensajes()
        AlAbrir("-", Nothing)
    End Sub

    Public Sub Pulsa(ByVal f As Form, ByVal cBoton As String)
        CType(f.Controls.Find(cBoton, True)(0), Button).PerformClick()
    End Sub

    Public Function Invoca(ByVal o As Object, ByVal cMetodo As String, ParamArray args() As Object) As Object
        Dim t = o.GetType
        While t.GetMethod(cMetodo, Todo) Is Nothing
            t = t.BaseType
        End While
        Return t.GetMethod(cMetodo, Todo).Invoke(o, args)
    End Function

    Public Function Campo(ByVal o As Object, ByVal cNombre As String) As Object
        Dim t = o.GetType
        While t.GetField(cNombre, Todo) Is Nothing AndAlso t.GetField("_" & cNombre, Todo) Is Nothing
            t = t.BaseType
        End While
        Return If(t.GetField(cNombre, Todo), t.GetField("_" & cNombre, Todo)).GetValue(o)
    End Function

    Public Sub Espera(ByVal nMs As Integer)
        Dim fin = Now.AddMilliseconds(nMs)
        While Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Opens the main window as the program does, answering the login dialog.</summary>
    Public Function Inicia(ByVal cUsuario As String, ByVal cClave As String) As MainWindows
        AlAbrir("frmLogin", Sub(f)
                                f.Controls("txtUsuario").Text = cUsuario
                                f.Controls("txtClave").Text = cClave
                                Pulsa(f, "butAceptar")
                                If f.Visible Then Pulsa(f, "butCancelar")
                            End Sub)
        Dim w As New MainWindows
        w.Show()
        Espera(200)
        Return w
    End Function

    ''' <summary>The ribbon item of that name, on any page.</summary>
    Public Function Item(ByVal w As MainWindows, ByVal cNombre As String) As DevExpress.XtraBars.BarItem
        For Each p In Campo(w, "MyRibbon").Pages
            For Each g In p.Groups
                For Each l In g.ItemLinks
                    If l.Item.Name = cNombre Then Return l.Item
                Next
            Next
        Next
        Return Nothing
    End Function
End Module

''' <summary>Each test starts and ends on a fresh database, with no form open.</summary>
Public MustInherit Class ConBaseNueva
    Implements IDisposable

    Public Sub New()
        NuevaBase()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        NuevaBase()
    End Sub
End Class
