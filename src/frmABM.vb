' A partial form class that holds the shared state and event handlers for a record-editing form
' built from a grid on its first tab page and edit pages on the second and third. Load builds the
' form, takes the first page's controls out of the tab order, checks whether page 3 holds real
' fields, loads the grid and sizes modal windows through a counter shared by every instance. Key
' handlers make Enter act as Tab, accept or cancel with F2 and Escape while an edit page is
' visible, and refresh with F5. Grid skin colors and multi-select are set separately.
Imports d3E5Yc.FuncionesAbm
Imports d3E5Yc.DesData
Imports d3E5Yc.Dialogos
Imports d3E5Yc.ADOTiposDTS

Partial Public Class frmABM
    ''' <summary>
    ''' Starts as a plain Object and is replaced in Formulario_Load by the result of
    ''' cEmpresa.nGet(1).
    ''' </summary>
    Protected eGLOEmpresa = New Object
    Protected nFORMEmp As Int32 = 0
    Protected nFORMNro As Int32 = 0
    Private nCueFORMNro As Int32 = 0
    Protected nRequest As Int32 = 0
    Protected nResponse As Int32 = 0
    Protected cRetBorrar As String = ""
    Protected cRetCancelar As String
    Protected cNomForm As String = ""
    Public bAcceso As Boolean = False
    Protected dtControles As New DataTable
    Private sFormNAME As String = ""
    Private bRadGrupo As Boolean = False
    Protected sMensajeERROR As String = ""
    Protected sQueryGrilla As String = ""
    Protected bCargarGrilla As Boolean = True
    Protected bTotGrid As Boolean = True
    Protected bReInsert As Boolean = False
    Protected gCancelaFicha As Boolean = False
    Protected gENiveles
    Protected gEUsuario
    Protected bFichaEditable As Boolean = True
    Protected bINSERTEditable As Boolean = True
    Protected bUPDATEEditable As Boolean = True
    Protected bDELETEEditable As Boolean = True
    Protected bAjustaGrilla As Boolean = True
    Protected bGeneraFooter As Boolean = True

    ''' <summary>
    ''' Codes for the kind of total a grid column shows, kept alongside the TotalGrilla entries in
    ''' eTotGRIDLista.
    ''' </summary>
    Protected Const eTotGridSUM As Int32 = 0
    Protected Const eTotGridCOUNT As Int32 = 1
    Protected eTotGRIDLista As New List(Of TotalGrilla)
    Private _xDT As Object


    Protected bPage3 As Boolean = False
    Protected bFormuModal As Boolean = True
    Private nW As Integer = 10, nH As Integer = 10
    ''' <summary>
    ''' Shared by all instances, so nested modal forms shrink in steps. For example, with winWidth
    ''' 1200 the first modal gets nIniW = 1170 - 10 = 1160 and the second gets 1150.
    ''' </summary>
    Private Shared nNroModal As Integer = 0, nIniW As Integer = 0, nIniH As Integer = 0
    Private bInicializaVistas As Boolean = False
    Protected bRedefineVistas As Boolean = True
    Protected nIdVistaForm As Integer = 0
    Private bSelector As Boolean = False
    Private bGrillaSeleccionable As Boolean = False
    Protected sNombreExport As String = ""

    ''' <summary>
    ''' Guard that lets ConfigurarMultiSelect apply its settings only once per instance.
    ''' </summary>
    Private _SeteoMultiSelect As Boolean = False
    Protected bMultiSelect As Boolean = False
    Protected oConexion As Object
    Protected bSelectDual As Boolean = False
    Protected bVisibleDual As Boolean = False
    ''' <summary>
    ''' These strings match the MsgBoxResult values for Yes (6), No (7) and Cancel (2).
    ''' </summary>
    Protected Const BUTMessageSI As String = "6"
    Protected Const BUTMessageNO As String = "7"
    Protected Const BUTMessageCANCEL As String = "2"
    Protected bAdjuntos As Boolean = True
    Protected bFocusGrilla As Boolean = True
    Private cSkin As String = String.Empty
    Private oFormActual As Object


    ''' <summary>
    ''' The What index is ignored, so every index reads and writes the same _xDT.
    ''' </summary>
    Private Property xDT(What As Integer) As Object
        Get
            Return _xDT
        End Get
        Set(value As Object)
            _xDT = value
        End Set
    End Property


    'colores de skin

    Protected ImagesObjects As New Hashtable

    Public Sub AplicarSkinGrilla()
        ' The current colors are read after CambiaSkins, so each case overrides only the colors it
        ' changes and the rest are written back unchanged.
        Funciones.CambiaSkins(cSkin)

        Dim xRowBcolorPrev As Color = GridView1.Appearance.Row.BackColor
        Dim xRowBcolorPrevFocused As Color = GridView1.Appearance.FocusedRow.BackColor
        Dim xRowFcolorPrev As Color = GridView1.Appearance.Row.ForeColor
        Dim xRowFcolorPrevFocused As Color = GridView1.Appearance.FocusedRow.ForeColor

        ' Only "1", which sets row text to light gray, and "4", which sets the focused row
        ' background to sky blue, alter a color. Every other code leaves the colors as they were.
        Select Case cSkin

            Case "1" 'default
                xRowFcolorPrev = Color.LightGray
            Case "2" 'WXP
            Case "3" 'IW
            Case "4" 'Movie
                xRowBcolorPrevFocused = Color.SkyBlue
            Case "5" 'Filter
        End Select


        GridView1.Appearance.Row.BackColor = xRowBcolorPrev
        GridView1.Appearance.FocusedRow.BackColor = xRowBcolorPrevFocused
        GridView1.Appearance.Row.ForeColor = xRowFcolorPrev
        GridView1.Appearance.FocusedRow.ForeColor = xRowFcolorPrevFocused

    End Sub
    Private Sub Formulario_KeyPress(sender As Object, e As KeyPressEventArgs)

        ' Marking the key handled keeps the Enter character from reaching the control, and the
        ' sent Tab moves focus to the next one.
        If e.KeyChar = CChar(vbCr) Then
            e.Handled = True
            SendKeys.Send("{TAB}")

        End If


    End Sub

    Public Overridable Sub Formulario_KeyDown(sender As Object, e As KeyEventArgs)

        ' F2 saves only when the licence flag is set and the accept button is enabled. Escape
        ' cancels only on these edit pages.
        If (xPage2.PageVisible = True Or xPage3.PageVisible = True) Then
            If e.KeyValue = Keys.F2 Then
                If MyGlobal.Licencia = True Then If butAceptar.Enabled = True Then AceptarRegistro(Me, EventArgs.Empty)

            End If


            If e.KeyValue = Keys.Escape And (xPage2.PageVisible = True Or xPage3.PageVisible = True) Then
                CancelarRegistro(Me, EventArgs.Empty)
            End If


        Else


            If e.KeyValue = Keys.Escape Then
                Dim xUltimoBoton
                Try
                    xUltimoBoton = Nothing
                    If Not IsNothing(xUltimoBoton) Then xUltimoBoton.CausesValidation = False

                Catch ex As Exception
                End Try


            End If

        End If

        ' F5 refreshes the data whichever page is showing.
        If e.KeyValue = Keys.F5 Then RefrescarDatos(Me, EventArgs.Empty)

    End Sub
    Public Overridable Sub Formulario_Load(sender As Object, e As EventArgs)

        Dim xTTRESS = New Globalization.CultureInfo("")

        Threading.Thread.CurrentThread.CurrentCulture = xTTRESS
        xTab01.TabStop = False

        Dim xControl
        xControl = Nothing

        ArmaFormulario()

        ' The late-bound ButtonStyle assignment throws for controls that lack the property. The
        ' empty Catch swallows that, so the loop still reaches every control, and TabStop was
        ' already set through the typed reference.
        For Each x_Control As Control In xPage1.Controls
            Try
                xControl = x_Control
                x_Control.TabStop = False
                xControl.TabStop = False
                xControl.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
            Catch ex As Exception
            End Try
        Next

        For Each xControl2 As Control In xPage2.Controls


        Next
        ' bPage3 becomes true only if page 3 holds a control other than its own accept and cancel
        ' buttons, and only then are the page buttons added.
        bPage3 = False
        For Each xControl3 As Control In xPage3.Controls
            If (xControl3.Name <> "butAceptar3" And xControl3.Name <> "butCancelar3") Then bPage3 = True
        Next


        Dim PicAdjunto
        PicAdjunto = Me.PicAdjunto
        PicAdjunto.Visible = bAdjuntos

        If bPage3 Then
            AgregaBotonesPagina()
        End If


        Dim xClass
        xClass = New cEmpresa
        eGLOEmpresa = xClass.nGet(1)

        ' Unless a derived form turns bCargarGrilla off, the grid loads with empty arguments and
        ' the dual-select flag.
        If bCargarGrilla Then CargarGrilla("", "", "", bSelectDual)

        ' A modal form either steps the shared counter and sizes or, when bFormuModal is off,
        ' opens maximized.
        If oFormActual.Modal Then
            If bFormuModal Then
                If nNroModal = 0 Then
                    nIniW = MyGlobal.winWidth - 30
                    nIniH = MyGlobal.winHeight - 100
                End If
                nNroModal += 1
                nIniW -= nW
                nIniH -= nH

            Else
                oFormActual.WindowState = FormWindowState.Maximized

            End If
        End If

        ConfiguraFormCargado()

        ' The grid is set read-only after ConfiguraFormCargado, so settings made there cannot
        ' leave it editable.
        GridView1.OptionsBehavior.ReadOnly = True
        GridView1.OptionsBehavior.Editable = False

    End Sub
    Public Overridable Sub Control_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs)

        If e.KeyChar = CChar(vbCr) Then
            e.Handled = True
            SendKeys.Send("{TAB}")

        End If

    End Sub
    ''' <summary>
    ''' Selects all existing text on focus. Senders without Text or selection members throw, and the
    ''' Catch absorbs that.
    ''' </summary>
    Public Overridable Sub Texto_GotFocus(sender As Object, e As System.EventArgs)
        Try
            If Not String.IsNullOrEmpty(sender.text) Then
                sender.SelectionStart = 0
                sender.SelectionLength = sender.Text.Length
            End If
        Catch ex As Exception

        End Try
    End Sub
    Public Overridable Sub AjustarColumnasGrilla()
        Try


            ' Auto column width follows bAjustaGrilla, then columns are best-fitted to their
            ' content.
            GridView1.OptionsView.ColumnAutoWidth = bAjustaGrilla
            GridView1.BestFitColumns()
        Catch ex As Exception
        End Try
    End Sub

    Public Overridable Sub ConfigurarMultiSelect()
        Try
            ' After the first call, later calls change nothing, even if bMultiSelect changes. True
            ' gives checkbox row selection and false gives single-row selection.
            If Not _SeteoMultiSelect Then

                _SeteoMultiSelect = True
                If bMultiSelect Then

                    GridView1.OptionsSelection.MultiSelect = True
                    GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
                Else
                    GridView1.OptionsSelection.MultiSelect = False
                    GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.RowSelect
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub


End Class
