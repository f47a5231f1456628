Partial Public Class frmABM
    Inherits System.Windows.Forms.Form

    ' The screen's number, title and the connected user's access come from the forms table by the
    ' class name; the account form number is NroCue, or the form's own number when it has none.
    Public Sub New()
        InitializeComponent()
        oFormActual = Me
        Name = Me.GetType().Name
        Dim oForms As New dsFormulario
        Dim oForm = oForms.nGet(0, Name)
        nFORMNro = oForm.Id
        nCueFORMNro = If(oForm.NroCue = 0, oForm.Id, oForm.NroCue)
        cNomForm = oForm.nomform
        bAcceso = oForms.nAcceso(MyGlobal.UserConnected, nFORMNro)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.lblTitulo = New DevExpress.XtraEditors.LabelControl()
        Me.xTab01 = New DevExpress.XtraTab.XtraTabControl()
        Me.xPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.xPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.xPage3 = New DevExpress.XtraTab.XtraTabPage()
        Me.gDatos = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.butAgregar = New DevExpress.XtraEditors.SimpleButton()
        Me.butEditar = New DevExpress.XtraEditors.SimpleButton()
        Me.butBorrar = New DevExpress.XtraEditors.SimpleButton()
        Me.butExportar = New DevExpress.XtraEditors.SimpleButton()
        Me.butRefrescar = New DevExpress.XtraEditors.SimpleButton()
        Me.butImprimir = New DevExpress.XtraEditors.SimpleButton()
        Me.butOpcionVistas = New DevExpress.XtraEditors.SimpleButton()
        Me.butGrillaSeleccionable = New DevExpress.XtraEditors.SimpleButton()
        Me.chkGlobalDual = New DevExpress.XtraEditors.CheckEdit()
        Me.PicAdjunto = New System.Windows.Forms.PictureBox()
        Me.lblRegistros = New DevExpress.XtraEditors.LabelControl()
        Me.butAceptar = New DevExpress.XtraEditors.SimpleButton()
        Me.butCancelar = New DevExpress.XtraEditors.SimpleButton()
        Me.butAceptar3 = New DevExpress.XtraEditors.SimpleButton()
        Me.butCancelar3 = New DevExpress.XtraEditors.SimpleButton()
        Me.xTab01.SuspendLayout()
        Me.xPage1.Size = New System.Drawing.Size(804, 452)
        Me.xPage2.Size = New System.Drawing.Size(804, 452)
        Me.xPage3.Size = New System.Drawing.Size(804, 452)
        Me.xPage1.SuspendLayout()
        Me.xPage2.SuspendLayout()
        Me.xPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitulo.Location = New System.Drawing.Point(340, 6)
        Me.lblTitulo.Name = "lblTitulo"
        '
        'xTab01
        '
        Me.xTab01.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        Me.xTab01.Controls.Add(Me.xPage1)
        Me.xTab01.Controls.Add(Me.xPage2)
        Me.xTab01.Controls.Add(Me.xPage3)
        Me.xTab01.Location = New System.Drawing.Point(4, 34)
        Me.xTab01.Name = "xTab01"
        Me.xTab01.Size = New System.Drawing.Size(812, 482)
        '
        'xPage1
        '
        Me.xPage1.Controls.Add(Me.gDatos)
        Me.xPage1.Controls.Add(Me.butAgregar)
        Me.xPage1.Controls.Add(Me.butEditar)
        Me.xPage1.Controls.Add(Me.butBorrar)
        Me.xPage1.Controls.Add(Me.butExportar)
        Me.xPage1.Controls.Add(Me.butRefrescar)
        Me.xPage1.Controls.Add(Me.butImprimir)
        Me.xPage1.Controls.Add(Me.butOpcionVistas)
        Me.xPage1.Controls.Add(Me.butGrillaSeleccionable)
        Me.xPage1.Controls.Add(Me.chkGlobalDual)
        Me.xPage1.Controls.Add(Me.PicAdjunto)
        Me.xPage1.Controls.Add(Me.lblRegistros)
        Me.xPage1.Name = "xPage1"
        Me.xPage1.Text = "Lista"
        '
        'gDatos
        '
        Me.gDatos.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
        Me.gDatos.Location = New System.Drawing.Point(4, 4)
        Me.gDatos.MainView = Me.GridView1
        Me.gDatos.Name = "gDatos"
        Me.gDatos.Size = New System.Drawing.Size(796, 410)
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.gDatos
        Me.GridView1.Name = "GridView1"
        '
        'list page buttons
        '
        Dim aBotones() As Control = {Me.butAgregar, Me.butEditar, Me.butBorrar, Me.butExportar, Me.butRefrescar, Me.butImprimir, Me.butOpcionVistas, Me.butGrillaSeleccionable}
        Dim aNombres() As String = {"butAgregar", "butEditar", "butBorrar", "butExportar", "butRefrescar", "butImprimir", "butOpcionVistas", "butGrillaSeleccionable"}
        Dim aTextos() As String = {"Agregar", "Modificar", "Borrar", "Exportar", "Refrescar", "Imprimir", "Vistas", "Selección"}
        For i = 0 To aBotones.Length - 1
            aBotones(i).Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left, AnchorStyles)
            aBotones(i).Location = New System.Drawing.Point(4 + 86 * i, 420)
            aBotones(i).Name = aNombres(i)
            aBotones(i).Size = New System.Drawing.Size(82, 26)
            aBotones(i).Text = aTextos(i)
        Next
        '
        'chkGlobalDual
        '
        Me.chkGlobalDual.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Left, AnchorStyles)
        Me.chkGlobalDual.Location = New System.Drawing.Point(694, 424)
        Me.chkGlobalDual.Name = "chkGlobalDual"
        Me.chkGlobalDual.Size = New System.Drawing.Size(70, 20)
        Me.chkGlobalDual.Text = "Global"
        Me.chkGlobalDual.Visible = False
        '
        'PicAdjunto
        '
        Me.PicAdjunto.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        Me.PicAdjunto.BorderStyle = BorderStyle.FixedSingle
        Me.PicAdjunto.Location = New System.Drawing.Point(776, 420)
        Me.PicAdjunto.Name = "PicAdjunto"
        Me.PicAdjunto.Size = New System.Drawing.Size(24, 24)
        '
        'lblRegistros
        '
        Me.lblRegistros.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
        Me.lblRegistros.Location = New System.Drawing.Point(700, 426)
        Me.lblRegistros.Name = "lblRegistros"
        '
        'xPage2
        '
        Me.xPage2.Controls.Add(Me.butAceptar)
        Me.xPage2.Controls.Add(Me.butCancelar)
        Me.xPage2.Name = "xPage2"
        Me.xPage2.Text = "Datos"
        '
        'xPage3
        '
        Me.xPage3.Controls.Add(Me.butAceptar3)
        Me.xPage3.Controls.Add(Me.butCancelar3)
        Me.xPage3.Name = "xPage3"
        Me.xPage3.Text = "Adicionales"
        '
        'data page buttons
        '
        aBotones = {Me.butAceptar, Me.butCancelar, Me.butAceptar3, Me.butCancelar3}
        aNombres = {"butAceptar", "butCancelar", "butAceptar3", "butCancelar3"}
        aTextos = {"Aceptar (F2)", "Cancelar (Esc)", "Aceptar (F2)", "Cancelar (Esc)"}
        For i = 0 To aBotones.Length - 1
            aBotones(i).Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
            aBotones(i).Location = New System.Drawing.Point(604 + 96 * (i Mod 2), 420)
            aBotones(i).Name = aNombres(i)
            aBotones(i).Size = New System.Drawing.Size(92, 26)
            aBotones(i).Text = aTextos(i)
        Next
        '
        'frmABM
        '
        Me.ClientSize = New System.Drawing.Size(820, 520)
        Me.Controls.Add(Me.xTab01)
        Me.Controls.Add(Me.lblTitulo)
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.xTab01.ResumeLayout(False)
        Me.xPage1.ResumeLayout(False)
        Me.xPage2.ResumeLayout(False)
        Me.xPage3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
        '
        'events
        '
        AddHandler Me.Load, AddressOf Formulario_Load
        AddHandler Me.KeyDown, AddressOf Formulario_KeyDown
        AddHandler Me.KeyPress, AddressOf Formulario_KeyPress
        AddHandler Me.FormClosing, AddressOf CierraForm
        AddHandler Me.Resize, AddressOf Form_Resize
        AddHandler Me.GridView1.DoubleClick, AddressOf GridView1_DoubleClick
        AddHandler Me.GridView1.KeyDown, AddressOf ShortCutsAbm_General
        AddHandler Me.gDatos.Paint, AddressOf gDatos_Paint
        AddHandler Me.butAgregar.Click, AddressOf AgregarRegistro
        AddHandler Me.butEditar.Click, AddressOf ModificarRegistro
        AddHandler Me.butBorrar.Click, AddressOf EliminarRegistro
        AddHandler Me.butExportar.Click, AddressOf MuestraMenuExportar
        AddHandler Me.butRefrescar.Click, AddressOf RefrescarDatos
        AddHandler Me.butImprimir.Click, AddressOf ImprimirFormulario
        AddHandler Me.butOpcionVistas.Click, AddressOf MuestraMenuVista
        AddHandler Me.butAceptar.Click, AddressOf AceptarRegistro
        AddHandler Me.butAceptar3.Click, AddressOf AceptarRegistro
        AddHandler Me.butCancelar.Click, AddressOf CancelarRegistro
        AddHandler Me.butCancelar3.Click, AddressOf CancelarRegistro
    End Sub

    Friend WithEvents lblTitulo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents xTab01 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents xPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xPage2 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xPage3 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents gDatos As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents butAgregar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butEditar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butBorrar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butExportar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butRefrescar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butImprimir As DevExpress.XtraEditors.SimpleButton
    ' Public: the form reaches it through its late-bound self (oFormActual).
    Public WithEvents butOpcionVistas As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butGrillaSeleccionable As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chkGlobalDual As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents PicAdjunto As System.Windows.Forms.PictureBox
    Friend WithEvents lblRegistros As DevExpress.XtraEditors.LabelControl
    Friend WithEvents butAceptar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butCancelar As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butAceptar3 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents butCancelar3 As DevExpress.XtraEditors.SimpleButton
End Class
