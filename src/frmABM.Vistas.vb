' Saves and restores GridView1's column layout through dsVistas. A header from fxVistaFichaCrear
' identifies the layout, and its body rows store each column's name, position, initial position
' and visibility. AplicaVistaGuardada loads the stored rows onto the grid and records any grid
' column that is not yet stored as a hidden row. GuardaVista takes a snapshot of the grid and
' writes it only when HayCambiosVista finds a difference. It runs only while bRedefineVistas and
' bInicializaVistas are both True, and it clears bInicializaVistas on entry. A context menu placed
' at the cursor routes its choices to OpcionMenu_Click.
Partial Public Class frmABM

    ''' <summary>
    ''' Applies the stored layout for header idCabecera to the grid. hayColumnasNuevas is only ever
    ''' set to True here, never cleared, so the caller owns its reset.
    ''' </summary>
    Private Sub AplicaVistaGuardada(ByVal idCabecera As Long, ByRef hayColumnasNuevas As Boolean, ByVal idFormulario As Long)
        Dim resultado As String = "0"
        Dim cuerpo As Object
        Dim datos As Object = New dsVistas()
        ' When the grid has no columns, clearing bInicializaVistas makes GuardaVista return
        ' without saving.
        If GridView1.Columns.Count = 0 Then
            bInicializaVistas = False
        End If

        Dim cuerpoVista As List(Of Object)
        cuerpoVista = datos.nObtieneCuerpoVista(idCabecera)

        ' Any grid column with no stored row matching its FieldName is written as a new hidden
        ' row. Its current VisibleIndex becomes Orden and its AbsoluteIndex becomes OrdenInicial,
        ' which the reset option restores later. The new row is not added to cuerpoVista, so the
        ' passes below leave that column hidden.
        For Each c In GridView1.Columns

            cuerpo = cuerpoVista.Where(Function(w) w.Columna = c.FieldName).FirstOrDefault()

            If IsNothing(cuerpo) Then
                hayColumnasNuevas = True
                cuerpo = New dtsVistaCue()
                cuerpo.IdCab = idCabecera
                cuerpo.Orden = c.VisibleIndex
                cuerpo.OrdenInicial = c.AbsoluteIndex
                cuerpo.Columna = c.FieldName
                cuerpo.Visible = False
                resultado = datos.nAlt(cuerpo, MyGlobal.UserConnected, idFormulario)
            End If
        Next

        ' Hiding every column first means only columns with a stored row can become visible below.
        ' Stored rows whose name matches no grid column are skipped because the lookup returns
        ' Nothing.
        For Each c In GridView1.Columns
            c.Visible = False
        Next

        For Each item In cuerpoVista
            Dim columna As Object = GridView1.Columns(item.Columna)
            If Not IsNothing(columna) Then
                columna.VisibleIndex = item.Orden
            End If

        Next

        ' Visibility is applied in its own pass after all positions are set, so each column's
        ' final state comes from the stored Visible flag and not from the index assignment.
        For Each item In cuerpoVista
            Dim columna As Object = GridView1.Columns(item.Columna)
            If Not IsNothing(columna) Then
                columna.Visible = item.Visible
            End If
        Next

    End Sub

    ''' <summary>
    ''' Saves the grid layout when it differs from the stored one. With preguntar True the user
    ''' confirms through a No/Si dialog; otherwise the save goes ahead directly.
    ''' </summary>
    Private Sub GuardaVista(ByVal preguntar As Boolean)
        If Not bRedefineVistas Then
            Exit Sub
        End If
        If bInicializaVistas Then
            ' The flag is cleared before any work, so even a declined or unchanged save uses it
            ' up.
            bInicializaVistas = False
            Dim resultado As String = "0"
            Dim cabecera As Object
            Dim cuerpo As Object
            Dim datos As Object = New dsVistas()
            cabecera = fxVistaFichaCrear()

            Dim columnas As New List(Of Object)()
            ' A header Id of 0 leaves the list empty, which skips both the comparison and the
            ' save.
            If cabecera.Id <> 0 Then
                For Each c In GridView1.Columns
                    cuerpo = New dtsVistaCue()
                    cuerpo.IdCab = cabecera.Id
                    cuerpo.Columna = c.FieldName
                    cuerpo.Orden = c.VisibleIndex
                    cuerpo.Visible = c.Visible
                    columnas.Add(cuerpo)
                Next
            End If

            If columnas.Count > 0 Then
                If HayCambiosVista(cabecera.Id, columnas) Then

                    Dim respuesta As String = "No"
                    If preguntar Then
                        Dim ms As String = "Hay cambios en la grilla datos."
                        ms += vbNewLine + "Desea Guardarlos?"
                        Dim mb As Object = New frmMensaje()
                        mb.AgregarTitulo("ATENCION!")
                        mb.AgregarBoton("No")
                        mb.AgregarBoton("Si")
                        mb.AgregarMensaje(ms)
                        respuesta = mb.Mostrar()
                        mb.Dispose()
                        mb = Nothing
                    Else
                        respuesta = "Si"
                    End If

                    If respuesta = "Si" Then
                        resultado = datos.nGuardaCuerpoVista(columnas, MyGlobal.UserConnected, cabecera.IdForm)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub AccionEvento(sender As Object, e As EventArgs)
        AccionBoton()
    End Sub

    ''' <summary>
    ''' Builds a lookup key by joining the three texts and three numbers and removing every space,
    ''' then returns the value dsVistas holds for it. For example, "Ficha A", "B", "" with 1, 20, 3
    ''' gives "FichaAB1203".
    ''' </summary>
    Private Function ObtieneValorLlaveForm(ByVal texto1 As String, ByVal texto2 As String, ByVal texto3 As String, ByVal valor1 As Integer, ByVal valor2 As Integer, ByVal valor3 As Integer) As Integer
        Dim llave As String = texto1 + texto2 + texto3 + valor1.ToString() + valor2.ToString() + valor3.ToString()
        llave = llave.Replace(" ", "")
        Dim datos As Object = New dsVistas()
        Return datos.nObtieneValorLLaveForm(llave)
    End Function

    ''' <summary>
    ''' Returns True if any snapshot column is missing from the stored rows or differs in Orden or
    ''' Visible. Stored rows absent from the snapshot are ignored, and every column is checked
    ''' without stopping early.
    ''' </summary>
    Private Function HayCambiosVista(ByVal idCabecera As Long, ByVal columnas As List(Of Object)) As Boolean
        Dim hayCambios As Boolean = False

        Dim datos As Object = New dsVistas()
        Dim cuerpoGuardado As List(Of Object) = datos.nObtieneCuerpoVista(idCabecera)

        For Each columna In columnas

            Dim guardado As Object
            guardado = cuerpoGuardado.Where(Function(s) s.Columna = columna.Columna).FirstOrDefault()

            If Not IsNothing(guardado) Then
                If columna.Orden <> guardado.Orden Or columna.Visible <> guardado.Visible Then
                    hayCambios = True
                End If
            Else
                hayCambios = True
            End If
        Next
        Return hayCambios
    End Function

    Private Sub MuestraMenuVista(ByVal sender As Object, ByVal e As EventArgs)

        Dim menuOpciones As New ContextMenuStrip
        ' Passing ClickedItem as the sender lets OpcionMenu_Click read the item's Name directly.
        ' The Name values set below are the strings it compares against.
        AddHandler menuOpciones.ItemClicked, Sub(m, a) OpcionMenu_Click(a.ClickedItem, a)

        menuOpciones.Items.Add("Mostrar/Ocultar Lista de Campos").Name = "btnSelectorCampos"
        menuOpciones.Items.Add("Guardar Vista").Name = "btnGuardarVista"
        menuOpciones.Items.Add("Resetear Vista").Name = "btnResetearVista"

        Dim x As Integer = MousePosition.X
        Dim y As Integer = MousePosition.Y

        ' Disposal is queued with BeginInvoke so the menu is released after its Closed event
        ' finishes, not inside it.
        AddHandler menuOpciones.Closed, Sub() BeginInvoke(New MethodInvoker(AddressOf menuOpciones.Dispose))
        menuOpciones.Show(New Point(x, y))

    End Sub

    ''' <summary>
    ''' Lists the keyboard shortcuts as a menu at the cursor. No click handler is attached, so the
    ''' items only inform.
    ''' </summary>
    Private Sub MuestraMenuTeclas(ByVal sender As Object, ByVal e As EventArgs)
        Dim menuOpciones As New ContextMenuStrip

        menuOpciones.Items.Add("INS-Agregar").Name = "btnTecla1"
        menuOpciones.Items.Add("Ctrl+ENTER-Editar").Name = "btnTecla2"
        menuOpciones.Items.Add("DEL-Borrar").Name = "btnTecla3"
        menuOpciones.Items.Add("F5-Refrescar Datos").Name = "btnTecla4"
        menuOpciones.Items.Add("CTRL+F Panel de Busqueda").Name = "btnTecla5"
        menuOpciones.Items.Add("CTRL+F12 Ajuste Columnas Grilla").Name = "btnTecla6"
        menuOpciones.Items.Add("CTRL+P Imprime Formulario").Name = "btnTecla7"

        Dim x As Integer = MousePosition.X
        Dim y As Integer = MousePosition.Y

        AddHandler menuOpciones.Closed, Sub() BeginInvoke(New MethodInvoker(AddressOf menuOpciones.Dispose))
        menuOpciones.Show(New Point(x, y))
    End Sub

    Private Sub OpcionMenu_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim resultado As String = "0"
        Dim opcion As String = ""

        ' Reads the clicked item's Name. If that access throws, the item Name from the ToolStrip
        ' click arguments is used instead.
        Try
            opcion = sender.Name
        Catch
            opcion = CType(e, System.Windows.Forms.ToolStripItemClickedEventArgs).ClickedItem.Name
        End Try

        Dim valor As Integer = 0

        ' bSelector tracks whether the field list is open, so the same item both opens and closes
        ' it.
        If opcion = "btnSelectorCampos" Then
            If bSelector Then
                GridView1.HideCustomization()
            Else
                GridView1.ShowCustomization()
            End If
            bSelector = Not bSelector
        End If

        If opcion = "btnResetearVista" Then

            Dim ms As String = "Desea Resetear la vista?."
            Dim btn As String = "No"

            Dim mb As Object = New frmMensaje()
            mb.AgregarTitulo("ATENCION!")
            mb.AgregarBoton("No")
            mb.AgregarBoton("Si")
            mb.AgregarMensaje(ms)
            btn = mb.Mostrar()
            mb.Dispose()
            mb = Nothing

            ' Reset moves each grid column that has a stored row back to its OrdenInicial. Such a
            ' column is shown only if it is among the first 15 grid columns. Nothing is written
            ' until a later save.
            If btn = "Si" Then
                Dim cabecera As Object
                Dim cuerpo As Object
                Dim datos As Object = New dsVistas()

                cabecera = fxVistaFichaCrear()

                Dim columnas As List(Of Object)
                columnas = datos.nObtieneCuerpoVista(cabecera.Id)
                Dim contador As Integer = 0
                For Each c In GridView1.Columns

                    cuerpo = columnas.Where(Function(w) w.Columna = c.FieldName).FirstOrDefault()
                    If Not IsNothing(cuerpo) Then
                        c.VisibleIndex = cuerpo.OrdenInicial
                        If contador > 14 Then
                            c.Visible = False
                        Else
                            c.Visible = True
                        End If
                    End If
                    ' The counter advances for every grid column, stored or not, so the 16th
                    ' column (contador 15) and every later one is hidden. For example, a 20-column
                    ' grid keeps at most 15 visible.
                    contador = contador + 1

                Next

            End If

        End If

        If opcion = "btnGuardarVista" Then
            ' Passing False skips the confirmation, so any detected change is saved.
            GuardaVista(False)
            MsgBox("Vista Guardada.", MsgBoxStyle.OkOnly, "Atención")
        End If

    End Sub

End Class
