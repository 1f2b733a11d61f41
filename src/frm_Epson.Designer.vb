<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Epson
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstFuncao As System.Windows.Forms.ListView
    Friend WithEvents ColunaArquivo As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColunaData As System.Windows.Forms.ColumnHeader
    Friend WithEvents pbxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents txtDataInicio As DevExpress.XtraEditors.DateEdit
    Friend WithEvents txtDataFim As DevExpress.XtraEditors.DateEdit
    Friend WithEvents btnArquivo As System.Windows.Forms.Button
    Friend WithEvents lblAviso As System.Windows.Forms.Label
    Friend WithEvents pbPorcentagem As System.Windows.Forms.ProgressBar
    Friend WithEvents pbMenuOperacao As System.Windows.Forms.MenuItem
    Friend WithEvents pbMenuArquivo As System.Windows.Forms.MenuItem
    Friend WithEvents PbMenuSair As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColunaArquivo2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColunaData2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ColMarcar As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents pbMarcaTodos As System.Windows.Forms.MenuItem
    Friend WithEvents pbMenuDesmarcaTodos As System.Windows.Forms.MenuItem
    Friend WithEvents pbMenuEnviaEmail As System.Windows.Forms.MenuItem
    Friend WithEvents pbMenuSelecionaPeriodo As System.Windows.Forms.MenuItem
    Friend WithEvents AxActiveZip1 As AxACTIVEZIPLib.AxActiveZip
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FRM_Epson))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.pbMenuOperacao = New System.Windows.Forms.MenuItem()
        Me.pbMenuArquivo = New System.Windows.Forms.MenuItem()
        Me.pbMenuSelecionaPeriodo = New System.Windows.Forms.MenuItem()
        Me.pbMarcaTodos = New System.Windows.Forms.MenuItem()
        Me.pbMenuDesmarcaTodos = New System.Windows.Forms.MenuItem()
        Me.pbMenuEnviaEmail = New System.Windows.Forms.MenuItem()
        Me.PbMenuSair = New System.Windows.Forms.MenuItem()
        Me.pbxLogo = New System.Windows.Forms.PictureBox()
        Me.txtDataInicio = New DevExpress.XtraEditors.DateEdit()
        Me.txtDataFim = New DevExpress.XtraEditors.DateEdit()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnArquivo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lstFuncao = New System.Windows.Forms.ListView()
        Me.ColunaArquivo = New System.Windows.Forms.ColumnHeader()
        Me.ColunaData = New System.Windows.Forms.ColumnHeader()
        Me.lblAviso = New System.Windows.Forms.Label()
        Me.pbPorcentagem = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColMarcar = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColunaArquivo2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ColunaData2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AxActiveZip1 = New AxACTIVEZIPLib.AxActiveZip()
        CType(Me.txtDataInicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDataFim.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AxActiveZip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.pbMenuOperacao})
        '
        'pbMenuOperacao
        '
        Me.pbMenuOperacao.Index = 0
        Me.pbMenuOperacao.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.pbMenuArquivo, Me.pbMenuSelecionaPeriodo, Me.pbMarcaTodos, Me.pbMenuDesmarcaTodos, Me.pbMenuEnviaEmail, Me.PbMenuSair})
        Me.pbMenuOperacao.Text = "Operações"
        '
        'pbMenuArquivo
        '
        Me.pbMenuArquivo.Index = 0
        Me.pbMenuArquivo.Shortcut = System.Windows.Forms.Shortcut.F2
        Me.pbMenuArquivo.Text = "Gerar Arquivo"
        '
        'pbMenuSelecionaPeriodo
        '
        Me.pbMenuSelecionaPeriodo.Index = 1
        Me.pbMenuSelecionaPeriodo.Shortcut = System.Windows.Forms.Shortcut.F3
        Me.pbMenuSelecionaPeriodo.Text = "Selecionar pelo Periodo"
        '
        'pbMarcaTodos
        '
        Me.pbMarcaTodos.Index = 2
        Me.pbMarcaTodos.Shortcut = System.Windows.Forms.Shortcut.F8
        Me.pbMarcaTodos.Text = "Marcar Todos"
        '
        'pbMenuDesmarcaTodos
        '
        Me.pbMenuDesmarcaTodos.Index = 3
        Me.pbMenuDesmarcaTodos.Shortcut = System.Windows.Forms.Shortcut.F9
        Me.pbMenuDesmarcaTodos.Text = "Desmacar Todos"
        '
        'pbMenuEnviaEmail
        '
        Me.pbMenuEnviaEmail.Index = 4
        Me.pbMenuEnviaEmail.Text = "Enviar por Email"
        '
        'PbMenuSair
        '
        Me.PbMenuSair.Index = 5
        Me.PbMenuSair.Text = "Sair"
        '
        'pbxLogo
        '
        Me.pbxLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbxLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxLogo.Image = CType(resources.GetObject("pbxLogo.Image"), System.Drawing.Image)
        Me.pbxLogo.Location = New System.Drawing.Point(260, 432)
        Me.pbxLogo.Name = "pbxLogo"
        Me.pbxLogo.Size = New System.Drawing.Size(108, 59)
        Me.pbxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pbxLogo.TabIndex = 0
        Me.pbxLogo.TabStop = False
        '
        'txtDataInicio
        '
        Me.txtDataInicio.EditValue = New Date(2007, 12, 18, 0, 0, 0, 0)
        Me.txtDataInicio.EnterMoveNextControl = True
        Me.txtDataInicio.Location = New System.Drawing.Point(16, 26)
        Me.txtDataInicio.Name = "txtDataInicio"
        Me.txtDataInicio.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.txtDataInicio.Properties.Appearance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataInicio.Properties.Appearance.Options.UseForeColor = True
        Me.txtDataInicio.Properties.Appearance.Options.UseTextOptions = True
        Me.txtDataInicio.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataInicio.Properties.AppearanceDisabled.Options.UseTextOptions = True
        Me.txtDataInicio.Properties.AppearanceDisabled.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataInicio.Properties.AppearanceDropDown.Options.UseTextOptions = True
        Me.txtDataInicio.Properties.AppearanceDropDown.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataInicio.Properties.AppearanceDropDownHeader.Options.UseTextOptions = True
        Me.txtDataInicio.Properties.AppearanceDropDownHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataInicio.Properties.AppearanceFocused.Options.UseTextOptions = True
        Me.txtDataInicio.Properties.AppearanceFocused.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataInicio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtDataInicio.Size = New System.Drawing.Size(80, 20)
        Me.txtDataInicio.TabIndex = 0
        '
        'txtDataFim
        '
        Me.txtDataFim.EditValue = New Date(2007, 12, 18, 0, 0, 0, 0)
        Me.txtDataFim.EnterMoveNextControl = True
        Me.txtDataFim.Location = New System.Drawing.Point(136, 26)
        Me.txtDataFim.Name = "txtDataFim"
        Me.txtDataFim.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.txtDataFim.Properties.Appearance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDataFim.Properties.Appearance.Options.UseForeColor = True
        Me.txtDataFim.Properties.Appearance.Options.UseTextOptions = True
        Me.txtDataFim.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataFim.Properties.AppearanceDisabled.Options.UseTextOptions = True
        Me.txtDataFim.Properties.AppearanceDisabled.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataFim.Properties.AppearanceDropDown.Options.UseTextOptions = True
        Me.txtDataFim.Properties.AppearanceDropDown.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataFim.Properties.AppearanceDropDownHeader.Options.UseTextOptions = True
        Me.txtDataFim.Properties.AppearanceDropDownHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataFim.Properties.AppearanceFocused.Options.UseTextOptions = True
        Me.txtDataFim.Properties.AppearanceFocused.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.txtDataFim.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.txtDataFim.Size = New System.Drawing.Size(80, 20)
        Me.txtDataFim.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnArquivo)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtDataInicio)
        Me.GroupBox1.Controls.Add(Me.txtDataFim)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(352, 64)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Periodo"
        '
        'btnArquivo
        '
        Me.btnArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnArquivo.Location = New System.Drawing.Point(240, 23)
        Me.btnArquivo.Name = "btnArquivo"
        Me.btnArquivo.Size = New System.Drawing.Size(96, 26)
        Me.btnArquivo.TabIndex = 2
        Me.btnArquivo.Text = "Gerar Arquivo"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(108, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "a"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lstFuncao
        '
        Me.lstFuncao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstFuncao.BackColor = System.Drawing.Color.LightCyan
        Me.lstFuncao.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstFuncao.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColunaArquivo, Me.ColunaData})
        Me.lstFuncao.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstFuncao.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstFuncao.FullRowSelect = True
        Me.lstFuncao.GridLines = True
        Me.lstFuncao.HideSelection = False
        Me.lstFuncao.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lstFuncao.Location = New System.Drawing.Point(16, 91)
        Me.lstFuncao.MultiSelect = False
        Me.lstFuncao.Name = "lstFuncao"
        Me.lstFuncao.Size = New System.Drawing.Size(352, 322)
        Me.lstFuncao.TabIndex = 1
        Me.lstFuncao.View = System.Windows.Forms.View.Details
        Me.lstFuncao.Visible = False
        '
        'ColunaArquivo
        '
        Me.ColunaArquivo.Text = "Arquivo"
        Me.ColunaArquivo.Width = 228
        '
        'ColunaData
        '
        Me.ColunaData.Text = "Data"
        Me.ColunaData.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColunaData.Width = 123
        '
        'lblAviso
        '
        Me.lblAviso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblAviso.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAviso.Location = New System.Drawing.Point(16, 432)
        Me.lblAviso.Name = "lblAviso"
        Me.lblAviso.Size = New System.Drawing.Size(232, 59)
        Me.lblAviso.TabIndex = 2
        Me.lblAviso.Text = "Este aplicativo utiliza funções da Epson, sendo de sua inteira responsabildade os " & _
        "arquivos gerados por esta função."
        Me.lblAviso.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pbPorcentagem
        '
        Me.pbPorcentagem.Location = New System.Drawing.Point(16, 502)
        Me.pbPorcentagem.Name = "pbPorcentagem"
        Me.pbPorcentagem.Size = New System.Drawing.Size(352, 23)
        Me.pbPorcentagem.TabIndex = 3
        Me.pbPorcentagem.Value = 100
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'GridControl1
        '
        '
        'GridControl1.EmbeddedNavigator
        '
        Me.GridControl1.EmbeddedNavigator.Name = ""
        Me.GridControl1.Location = New System.Drawing.Point(16, 91)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(352, 330)
        Me.GridControl1.TabIndex = 4
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Appearance.FocusedRow.BackColor = System.Drawing.Color.DarkGray
        Me.GridView1.Appearance.FocusedRow.ForeColor = System.Drawing.Color.White
        Me.GridView1.Appearance.FocusedRow.Options.UseBackColor = True
        Me.GridView1.Appearance.FocusedRow.Options.UseForeColor = True
        Me.GridView1.Appearance.HideSelectionRow.BackColor = System.Drawing.Color.Silver
        Me.GridView1.Appearance.HideSelectionRow.ForeColor = System.Drawing.Color.White
        Me.GridView1.Appearance.HideSelectionRow.Options.UseBackColor = True
        Me.GridView1.Appearance.HideSelectionRow.Options.UseForeColor = True
        Me.GridView1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColMarcar, Me.ColunaArquivo2, Me.ColunaData2})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.ColunaData2, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'ColMarcar
        '
        Me.ColMarcar.AppearanceCell.Options.UseTextOptions = True
        Me.ColMarcar.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColMarcar.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ColMarcar.AppearanceHeader.Options.UseFont = True
        Me.ColMarcar.AppearanceHeader.Options.UseTextOptions = True
        Me.ColMarcar.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColMarcar.Caption = "[x]"
        Me.ColMarcar.FieldName = "Marcar"
        Me.ColMarcar.Name = "ColMarcar"
        Me.ColMarcar.Visible = True
        Me.ColMarcar.VisibleIndex = 0
        Me.ColMarcar.Width = 60
        '
        'ColunaArquivo2
        '
        Me.ColunaArquivo2.AppearanceCell.Options.UseTextOptions = True
        Me.ColunaArquivo2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.ColunaArquivo2.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ColunaArquivo2.AppearanceHeader.Options.UseFont = True
        Me.ColunaArquivo2.AppearanceHeader.Options.UseTextOptions = True
        Me.ColunaArquivo2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColunaArquivo2.Caption = "Arquivo"
        Me.ColunaArquivo2.FieldName = "Arquivo"
        Me.ColunaArquivo2.Name = "ColunaArquivo2"
        Me.ColunaArquivo2.OptionsColumn.AllowEdit = False
        Me.ColunaArquivo2.OptionsColumn.AllowFocus = False
        Me.ColunaArquivo2.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.ColunaArquivo2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.ColunaArquivo2.OptionsColumn.ReadOnly = True
        Me.ColunaArquivo2.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Equals
        Me.ColunaArquivo2.Visible = True
        Me.ColunaArquivo2.VisibleIndex = 1
        Me.ColunaArquivo2.Width = 188
        '
        'ColunaData2
        '
        Me.ColunaData2.AppearanceCell.Options.UseTextOptions = True
        Me.ColunaData2.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColunaData2.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ColunaData2.AppearanceHeader.Options.UseFont = True
        Me.ColunaData2.AppearanceHeader.Options.UseTextOptions = True
        Me.ColunaData2.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.ColunaData2.Caption = "Data"
        Me.ColunaData2.DisplayFormat.FormatString = "d"
        Me.ColunaData2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.ColunaData2.FieldName = "Data"
        Me.ColunaData2.Name = "ColunaData2"
        Me.ColunaData2.OptionsColumn.AllowEdit = False
        Me.ColunaData2.OptionsColumn.AllowFocus = False
        Me.ColunaData2.OptionsColumn.AllowGroup = DevExpress.Utils.DefaultBoolean.[False]
        Me.ColunaData2.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[True]
        Me.ColunaData2.OptionsColumn.ReadOnly = True
        Me.ColunaData2.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Equals
        Me.ColunaData2.Visible = True
        Me.ColunaData2.VisibleIndex = 2
        Me.ColunaData2.Width = 90
        '
        'AxActiveZip1
        '
        Me.AxActiveZip1.Enabled = True
        Me.AxActiveZip1.Location = New System.Drawing.Point(168, 184)
        Me.AxActiveZip1.Name = "AxActiveZip1"
        Me.AxActiveZip1.OcxState = CType(resources.GetObject("AxActiveZip1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxActiveZip1.Size = New System.Drawing.Size(32, 32)
        Me.AxActiveZip1.TabIndex = 5
        '
        'FRM_Epson
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 539)
        Me.Controls.Add(Me.AxActiveZip1)
        Me.Controls.Add(Me.lblAviso)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.pbxLogo)
        Me.Controls.Add(Me.pbPorcentagem)
        Me.Controls.Add(Me.GridControl1)
        Me.Controls.Add(Me.lstFuncao)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "FRM_Epson"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = ".: Epson :."
        CType(Me.txtDataInicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDataFim.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AxActiveZip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
