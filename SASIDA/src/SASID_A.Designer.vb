Partial Class SASID_A
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim ChartArea8 As System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Label15 As System.Windows.Forms.Label
        Dim Label14 As System.Windows.Forms.Label
        Dim Lb_Esp2016 As System.Windows.Forms.Label
        Dim Lb_Line As System.Windows.Forms.Label
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        ChartArea8 = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series16 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title9 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea5 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series18 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title7 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series15 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title4 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea1_1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series19 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series20 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series21 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title6 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Me.Flow_Latitud = New System.Windows.Forms.FlowLayoutPanel()
        Me.Txt_Latitud = New System.Windows.Forms.TextBox()
        Me.Flow_Longitud = New System.Windows.Forms.FlowLayoutPanel()
        Me.Txt_Longitud = New System.Windows.Forms.TextBox()
        Me.TSS_Lb_Doomy = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Flow_Graph = New System.Windows.Forms.FlowLayoutPanel()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.Flow_EspOptions = New System.Windows.Forms.FlowLayoutPanel()
        Me.TablePanel_4 = New System.Windows.Forms.TableLayoutPanel()
        Me.CBox_k1_4 = New System.Windows.Forms.ComboBox()
        Me.CBox_Q_4 = New System.Windows.Forms.ComboBox()
        Me.CBox_Irreg_4 = New System.Windows.Forms.ComboBox()
        Me.CBox_Grupo_4 = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.ChBox_EPUShow = New System.Windows.Forms.CheckBox()
        Me.DataView_2 = New System.Windows.Forms.DataGridView()
        Me.CInf_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CInf_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CB_ViewData = New System.Windows.Forms.Button()
        Me.Panel_GraphData = New System.Windows.Forms.Panel()
        Me.Graf_1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Panel_Space = New System.Windows.Forms.Panel()
        Me.DataView_3 = New System.Windows.Forms.DataGridView()
        Me.CData_1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CData_2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CBox_EligeEsp = New System.Windows.Forms.ComboBox()
        Me.Tbl_Graphs = New System.Windows.Forms.TableLayoutPanel()
        Me.Chart_20 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart_15 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart_30 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart_40 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel_Mapa = New System.Windows.Forms.Panel()
        Me.CDMX_MapV = New MapViewerLibrary.MapViewer()
        Me.SS_Mapa = New System.Windows.Forms.StatusStrip()
        Me.SS_Label01 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SS_01_Coord = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSS_Lb_menor = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSS_Lb_Img = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSS_Lb_mayor = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Table_Options = New System.Windows.Forms.TableLayoutPanel()
        Me.CBox_SelOp = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Flow_Dir = New System.Windows.Forms.FlowLayoutPanel()
        Me.CBox_Municipio = New System.Windows.Forms.ComboBox()
        Me.Txt_Calle = New CustomTextBox.CustomTextBox()
        Me.Txt_Numero = New CustomTextBox.CustomTextBox()
        Me.Txt_Colonia = New CustomTextBox.CustomTextBox()
        Me.Txt_CodigoPostal = New CustomTextBox.CustomTextBox()
        Me.CB_Buscar = New System.Windows.Forms.Button()
        Me.CBox_Results = New System.Windows.Forms.ComboBox()
        Me.Panel_OneResult = New System.Windows.Forms.Panel()
        Me.Txt_OneResult = New System.Windows.Forms.TextBox()
        Me.Flow_Coord = New System.Windows.Forms.FlowLayoutPanel()
        Me.CB_Current = New System.Windows.Forms.Button()
        Me.CB_Modificar = New System.Windows.Forms.Button()
        Me.CB_CoordMoreLess = New System.Windows.Forms.Button()
        Me.ChBox_SelDot = New System.Windows.Forms.CheckBox()
        Me.Uper_Menu = New System.Windows.Forms.MenuStrip()
        Me.Tsm_01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_01_Cerrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_04 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_04_Sel = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_04_sel_punto = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_04_sel_coord = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_04_sel_dir = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Exportar = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_ArchivoPDF = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_ArhivoTexto = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_ArchivoComas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_MasOp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Vairacion = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_InterBi = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_varTs = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_varc = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_vara0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_vark = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Compara = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Com_04ApA = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Com_04Zona = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Com_Todo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_02_Com_Nada = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_03 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_03_MostrarMuni = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_03_DivLomas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_03_CentrarMapa = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_03_PosIni = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_05_About = New System.Windows.Forms.ToolStripMenuItem()
        Me.Flow_01 = New System.Windows.Forms.FlowLayoutPanel()
        Me.MyFlow_0 = New System.Windows.Forms.Panel()
        Me.MyFlow_1 = New System.Windows.Forms.Panel()
        Me.SS_Main = New System.Windows.Forms.StatusStrip()
        Me.SS_Main_Label01 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SS_Main_CoordSel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SS_Lb_Doomy = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SS_Lb_Mallas = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BkWk = New System.ComponentModel.BackgroundWorker()
        Me.Tsm_06 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_06_Undo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tsm_06_Redo = New System.Windows.Forms.ToolStripMenuItem()
        Label15 = New System.Windows.Forms.Label()
        Label14 = New System.Windows.Forms.Label()
        Lb_Esp2016 = New System.Windows.Forms.Label()
        Lb_Line = New System.Windows.Forms.Label()
        Me.Flow_Latitud.SuspendLayout()
        Me.Flow_Longitud.SuspendLayout()
        Me.Flow_Graph.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Flow_EspOptions.SuspendLayout()
        Me.TablePanel_4.SuspendLayout()
        CType(Me.DataView_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_GraphData.SuspendLayout()
        CType(Me.Graf_1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Space.SuspendLayout()
        CType(Me.DataView_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tbl_Graphs.SuspendLayout()
        CType(Me.Chart_20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart_15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart_30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart_40, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel_Mapa.SuspendLayout()
        Me.SS_Mapa.SuspendLayout()
        Me.Table_Options.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Flow_Dir.SuspendLayout()
        Me.Panel_OneResult.SuspendLayout()
        Me.Flow_Coord.SuspendLayout()
        Me.Uper_Menu.SuspendLayout()
        Me.Flow_01.SuspendLayout()
        Me.SS_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label15
        '
        Label15.AutoSize = True
        Label15.Location = New System.Drawing.Point(6, 6)
        Label15.Margin = New System.Windows.Forms.Padding(6, 6, 3, 0)
        Label15.Name = "Label15"
        Label15.Size = New System.Drawing.Size(39, 13)
        Label15.TabIndex = 1
        Label15.Text = "Latitud"
        '
        'Label14
        '
        Label14.AutoSize = True
        Label14.Location = New System.Drawing.Point(6, 6)
        Label14.Margin = New System.Windows.Forms.Padding(6, 6, 3, 0)
        Label14.Name = "Label14"
        Label14.Size = New System.Drawing.Size(48, 13)
        Label14.TabIndex = 1
        Label14.Text = "Longitud"
        '
        'Lb_Esp2016
        '
        Lb_Esp2016.AutoSize = True
        Lb_Esp2016.CausesValidation = False
        Lb_Esp2016.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Lb_Esp2016.Location = New System.Drawing.Point(3, 3)
        Lb_Esp2016.Margin = New System.Windows.Forms.Padding(3)
        Lb_Esp2016.Name = "Lb_Esp2016"
        Lb_Esp2016.Size = New System.Drawing.Size(89, 13)
        Lb_Esp2016.TabIndex = 0
        Lb_Esp2016.Text = "Espectro 2016"
        '
        'Lb_Line
        '
        Lb_Line.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Lb_Line.Dock = System.Windows.Forms.DockStyle.Top
        Lb_Line.Location = New System.Drawing.Point(0, 0)
        Lb_Line.Margin = New System.Windows.Forms.Padding(0)
        Lb_Line.Name = "Lb_Line"
        Lb_Line.Size = New System.Drawing.Size(660, 1)
        Lb_Line.TabIndex = 3
        '
        'Flow_Latitud
        '
        Me.Flow_Latitud.AutoSize = True
        Me.Flow_Latitud.CausesValidation = False
        Me.Flow_Latitud.Controls.Add(Label15)
        Me.Flow_Latitud.Controls.Add(Me.Txt_Latitud)
        Me.Flow_Latitud.Location = New System.Drawing.Point(29, 15)
        Me.Flow_Latitud.Name = "Flow_Latitud"
        Me.Flow_Latitud.Size = New System.Drawing.Size(154, 23)
        Me.Flow_Latitud.TabIndex = 1
        Me.Flow_Latitud.WrapContents = False
        '
        'Txt_Latitud
        '
        Me.Txt_Latitud.Location = New System.Drawing.Point(51, 3)
        Me.Txt_Latitud.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Txt_Latitud.Name = "Txt_Latitud"
        Me.Txt_Latitud.Size = New System.Drawing.Size(100, 20)
        Me.Txt_Latitud.TabIndex = 0
        Me.Txt_Latitud.Text = "19.43434"
        '
        'Flow_Longitud
        '
        Me.Flow_Longitud.AutoSize = True
        Me.Flow_Longitud.CausesValidation = False
        Me.Flow_Longitud.Controls.Add(Label14)
        Me.Flow_Longitud.Controls.Add(Me.Txt_Longitud)
        Me.Flow_Longitud.Location = New System.Drawing.Point(189, 15)
        Me.Flow_Longitud.Name = "Flow_Longitud"
        Me.Flow_Longitud.Size = New System.Drawing.Size(166, 23)
        Me.Flow_Longitud.TabIndex = 2
        Me.Flow_Longitud.WrapContents = False
        '
        'Txt_Longitud
        '
        Me.Txt_Longitud.Location = New System.Drawing.Point(63, 3)
        Me.Txt_Longitud.Margin = New System.Windows.Forms.Padding(6, 3, 3, 0)
        Me.Txt_Longitud.Name = "Txt_Longitud"
        Me.Txt_Longitud.Size = New System.Drawing.Size(100, 20)
        Me.Txt_Longitud.TabIndex = 0
        Me.Txt_Longitud.Text = "-99.13283"
        '
        'TSS_Lb_Doomy
        '
        Me.TSS_Lb_Doomy.AutoSize = False
        Me.TSS_Lb_Doomy.Name = "TSS_Lb_Doomy"
        Me.TSS_Lb_Doomy.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.TSS_Lb_Doomy.Size = New System.Drawing.Size(15, 15)
        '
        'Flow_Graph
        '
        Me.Flow_Graph.AutoSize = True
        Me.Flow_Graph.Controls.Add(Me.FlowLayoutPanel1)
        Me.Flow_Graph.Controls.Add(Me.CB_ViewData)
        Me.Flow_Graph.Controls.Add(Me.Panel_GraphData)
        Me.Flow_Graph.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.Flow_Graph.Location = New System.Drawing.Point(735, 25)
        Me.Flow_Graph.Name = "Flow_Graph"
        Me.Flow_Graph.Padding = New System.Windows.Forms.Padding(0, 22, 0, 0)
        Me.Flow_Graph.Size = New System.Drawing.Size(506, 661)
        Me.Flow_Graph.TabIndex = 1
        Me.Flow_Graph.WrapContents = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.Flow_EspOptions)
        Me.FlowLayoutPanel1.Controls.Add(Me.DataView_2)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(3, 25)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(500, 176)
        Me.FlowLayoutPanel1.TabIndex = 0
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'Flow_EspOptions
        '
        Me.Flow_EspOptions.AutoSize = True
        Me.Flow_EspOptions.Controls.Add(Lb_Esp2016)
        Me.Flow_EspOptions.Controls.Add(Me.TablePanel_4)
        Me.Flow_EspOptions.Controls.Add(Me.ChBox_EPUShow)
        Me.Flow_EspOptions.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.Flow_EspOptions.Location = New System.Drawing.Point(3, 3)
        Me.Flow_EspOptions.Name = "Flow_EspOptions"
        Me.Flow_EspOptions.Size = New System.Drawing.Size(238, 170)
        Me.Flow_EspOptions.TabIndex = 0
        Me.Flow_EspOptions.WrapContents = False
        '
        'TablePanel_4
        '
        Me.TablePanel_4.AutoSize = True
        Me.TablePanel_4.ColumnCount = 2
        Me.TablePanel_4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TablePanel_4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TablePanel_4.Controls.Add(Me.CBox_k1_4, 1, 3)
        Me.TablePanel_4.Controls.Add(Me.CBox_Q_4, 1, 2)
        Me.TablePanel_4.Controls.Add(Me.CBox_Irreg_4, 1, 1)
        Me.TablePanel_4.Controls.Add(Me.CBox_Grupo_4, 1, 0)
        Me.TablePanel_4.Controls.Add(Me.Label29, 0, 0)
        Me.TablePanel_4.Controls.Add(Me.Label30, 0, 1)
        Me.TablePanel_4.Controls.Add(Me.Label31, 0, 2)
        Me.TablePanel_4.Controls.Add(Me.Label32, 0, 3)
        Me.TablePanel_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TablePanel_4.Location = New System.Drawing.Point(3, 22)
        Me.TablePanel_4.Name = "TablePanel_4"
        Me.TablePanel_4.RowCount = 4
        Me.TablePanel_4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TablePanel_4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TablePanel_4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TablePanel_4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TablePanel_4.Size = New System.Drawing.Size(232, 116)
        Me.TablePanel_4.TabIndex = 1
        '
        'CBox_k1_4
        '
        Me.CBox_k1_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_k1_4.FormattingEnabled = True
        Me.CBox_k1_4.Location = New System.Drawing.Point(158, 91)
        Me.CBox_k1_4.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.CBox_k1_4.Name = "CBox_k1_4"
        Me.CBox_k1_4.Size = New System.Drawing.Size(70, 21)
        Me.CBox_k1_4.TabIndex = 7
        '
        'CBox_Q_4
        '
        Me.CBox_Q_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_Q_4.FormattingEnabled = True
        Me.CBox_Q_4.Location = New System.Drawing.Point(158, 62)
        Me.CBox_Q_4.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.CBox_Q_4.Name = "CBox_Q_4"
        Me.CBox_Q_4.Size = New System.Drawing.Size(70, 21)
        Me.CBox_Q_4.TabIndex = 5
        '
        'CBox_Irreg_4
        '
        Me.CBox_Irreg_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_Irreg_4.FormattingEnabled = True
        Me.CBox_Irreg_4.Location = New System.Drawing.Point(158, 33)
        Me.CBox_Irreg_4.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.CBox_Irreg_4.Name = "CBox_Irreg_4"
        Me.CBox_Irreg_4.Size = New System.Drawing.Size(70, 21)
        Me.CBox_Irreg_4.TabIndex = 3
        '
        'CBox_Grupo_4
        '
        Me.CBox_Grupo_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_Grupo_4.FormattingEnabled = True
        Me.CBox_Grupo_4.Location = New System.Drawing.Point(158, 4)
        Me.CBox_Grupo_4.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
        Me.CBox_Grupo_4.Name = "CBox_Grupo_4"
        Me.CBox_Grupo_4.Size = New System.Drawing.Size(70, 21)
        Me.CBox_Grupo_4.TabIndex = 1
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(4, 4)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(147, 13)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "Factor de importancia (Grupo)"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(4, 33)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(112, 13)
        Me.Label30.TabIndex = 2
        Me.Label30.Text = "Factor de irregularidad"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(4, 62)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(150, 13)
        Me.Label31.TabIndex = 4
        Me.Label31.Text = "F. comportamiento sísmico (Q)"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(4, 91)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(129, 13)
        Me.Label32.TabIndex = 6
        Me.Label32.Text = "F. de hiperestaticidad (k1)"
        '
        'ChBox_EPUShow
        '
        Me.ChBox_EPUShow.AutoSize = True
        Me.ChBox_EPUShow.Location = New System.Drawing.Point(3, 144)
        Me.ChBox_EPUShow.Name = "ChBox_EPUShow"
        Me.ChBox_EPUShow.Padding = New System.Windows.Forms.Padding(3)
        Me.ChBox_EPUShow.Size = New System.Drawing.Size(92, 23)
        Me.ChBox_EPUShow.TabIndex = 3
        Me.ChBox_EPUShow.Text = "Mostrar EPU"
        Me.ChBox_EPUShow.UseVisualStyleBackColor = True
        '
        'DataView_2
        '
        Me.DataView_2.AllowUserToAddRows = False
        Me.DataView_2.AllowUserToDeleteRows = False
        Me.DataView_2.AllowUserToResizeRows = False
        Me.DataView_2.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataView_2.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataView_2.BackgroundColor = System.Drawing.SystemColors.ControlLightLight
        Me.DataView_2.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.DataView_2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.DataView_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataView_2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CInf_1, Me.CInf_2})
        Me.DataView_2.Location = New System.Drawing.Point(247, 3)
        Me.DataView_2.Name = "DataView_2"
        Me.DataView_2.ReadOnly = True
        Me.DataView_2.RowHeadersVisible = False
        Me.DataView_2.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.DataView_2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataView_2.Size = New System.Drawing.Size(250, 135)
        Me.DataView_2.TabIndex = 1
        '
        'CInf_1
        '
        Me.CInf_1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CInf_1.HeaderText = "Propiedad"
        Me.CInf_1.Name = "CInf_1"
        Me.CInf_1.ReadOnly = True
        Me.CInf_1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CInf_2
        '
        Me.CInf_2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CInf_2.HeaderText = "Valor"
        Me.CInf_2.Name = "CInf_2"
        Me.CInf_2.ReadOnly = True
        Me.CInf_2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CB_ViewData
        '
        Me.CB_ViewData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CB_ViewData.AutoSize = True
        Me.CB_ViewData.Location = New System.Drawing.Point(429, 204)
        Me.CB_ViewData.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.CB_ViewData.Name = "CB_ViewData"
        Me.CB_ViewData.Size = New System.Drawing.Size(75, 27)
        Me.CB_ViewData.TabIndex = 1
        Me.CB_ViewData.Text = "&Datos"
        Me.CB_ViewData.UseVisualStyleBackColor = True
        '
        'Panel_GraphData
        '
        Me.Panel_GraphData.Controls.Add(Me.Graf_1)
        Me.Panel_GraphData.Controls.Add(Me.Panel_Space)
        Me.Panel_GraphData.Controls.Add(Me.Tbl_Graphs)
        Me.Panel_GraphData.Location = New System.Drawing.Point(3, 234)
        Me.Panel_GraphData.Name = "Panel_GraphData"
        Me.Panel_GraphData.Padding = New System.Windows.Forms.Padding(0, 22, 0, 0)
        Me.Panel_GraphData.Size = New System.Drawing.Size(500, 424)
        Me.Panel_GraphData.TabIndex = 2
        '
        'Graf_1
        '
        Me.Graf_1.BorderlineColor = System.Drawing.Color.Black
        Me.Graf_1.BorderlineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea4.AxisX.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisX.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisX.Title = "T, en s"
        ChartArea4.AxisY.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisY.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea4.AxisY.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Horizontal
        ChartArea4.AxisY.Title = "a"
        ChartArea4.BorderColor = System.Drawing.Color.Silver
        ChartArea4.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea4.Name = "ChartArea1"
        Me.Graf_1.ChartAreas.Add(ChartArea4)
        Me.Graf_1.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Alignment = System.Drawing.StringAlignment.Center
        Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Bottom
        Legend1.IsEquallySpacedItems = True
        Legend1.LegendItemOrder = System.Windows.Forms.DataVisualization.Charting.LegendItemOrder.ReversedSeriesOrder
        Legend1.Name = "Legend1"
        Me.Graf_1.Legends.Add(Legend1)
        Me.Graf_1.Location = New System.Drawing.Point(0, 22)
        Me.Graf_1.Margin = New System.Windows.Forms.Padding(0)
        Me.Graf_1.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Graf_1.Name = "Graf_1"
        Me.Graf_1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.Graf_1.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.Blue, System.Drawing.Color.Green}
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series4.Color = System.Drawing.Color.Black
        Series4.Legend = "Legend1"
        Series4.LegendText = "ED 2016"
        Series4.Name = "Esp_1"
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series6.Color = System.Drawing.Color.DarkRed
        Series6.Legend = "Legend1"
        Series6.LegendText = "EE 2016"
        Series6.Name = "Esp_2"
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series7.Color = System.Drawing.Color.Blue
        Series7.Legend = "Legend1"
        Series7.LegendText = "EPU 2016"
        Series7.Name = "Esp_3"
        Series8.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.DashDot
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series8.Color = System.Drawing.Color.Red
        Series8.Legend = "Legend1"
        Series8.LegendText = "Ap A 2004"
        Series8.Name = "Esp_4"
        Series9.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series9.ChartArea = "ChartArea1"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series9.Color = System.Drawing.Color.Blue
        Series9.Legend = "Legend1"
        Series9.LegendText = "Zonas 2004"
        Series9.Name = "Esp_5"
        Me.Graf_1.Series.Add(Series4)
        Me.Graf_1.Series.Add(Series6)
        Me.Graf_1.Series.Add(Series7)
        Me.Graf_1.Series.Add(Series8)
        Me.Graf_1.Series.Add(Series9)
        Me.Graf_1.Size = New System.Drawing.Size(200, 402)
        Me.Graf_1.TabIndex = 1
        Me.Graf_1.TabStop = False
        Me.Graf_1.Text = "Chart1"
        '
        'Panel_Space
        '
        Me.Panel_Space.AutoSize = True
        Me.Panel_Space.CausesValidation = False
        Me.Panel_Space.Controls.Add(Me.DataView_3)
        Me.Panel_Space.Controls.Add(Me.CBox_EligeEsp)
        Me.Panel_Space.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel_Space.Location = New System.Drawing.Point(-265, 22)
        Me.Panel_Space.Name = "Panel_Space"
        Me.Panel_Space.Padding = New System.Windows.Forms.Padding(6, 0, 0, 0)
        Me.Panel_Space.Size = New System.Drawing.Size(165, 402)
        Me.Panel_Space.TabIndex = 0
        '
        'DataView_3
        '
        Me.DataView_3.AllowUserToAddRows = False
        Me.DataView_3.AllowUserToDeleteRows = False
        Me.DataView_3.AllowUserToResizeColumns = False
        Me.DataView_3.AllowUserToResizeRows = False
        Me.DataView_3.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DataView_3.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataView_3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.DataView_3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataView_3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CData_1, Me.CData_2})
        Me.DataView_3.Dock = System.Windows.Forms.DockStyle.Right
        Me.DataView_3.Location = New System.Drawing.Point(6, 21)
        Me.DataView_3.Margin = New System.Windows.Forms.Padding(0)
        Me.DataView_3.Name = "DataView_3"
        Me.DataView_3.ReadOnly = True
        Me.DataView_3.RowHeadersVisible = False
        Me.DataView_3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataView_3.Size = New System.Drawing.Size(159, 381)
        Me.DataView_3.TabIndex = 1
        '
        'CData_1
        '
        Me.CData_1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CData_1.HeaderText = "T (s)"
        Me.CData_1.Name = "CData_1"
        Me.CData_1.ReadOnly = True
        Me.CData_1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CData_1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CData_2
        '
        Me.CData_2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.CData_2.HeaderText = "a"
        Me.CData_2.Name = "CData_2"
        Me.CData_2.ReadOnly = True
        Me.CData_2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CData_2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CBox_EligeEsp
        '
        Me.CBox_EligeEsp.Dock = System.Windows.Forms.DockStyle.Top
        Me.CBox_EligeEsp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_EligeEsp.FormattingEnabled = True
        Me.CBox_EligeEsp.Location = New System.Drawing.Point(6, 0)
        Me.CBox_EligeEsp.Name = "CBox_EligeEsp"
        Me.CBox_EligeEsp.Size = New System.Drawing.Size(159, 21)
        Me.CBox_EligeEsp.TabIndex = 0
        '
        'Tbl_Graphs
        '
        Me.Tbl_Graphs.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.Tbl_Graphs.ColumnCount = 2
        Me.Tbl_Graphs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tbl_Graphs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tbl_Graphs.Controls.Add(Me.Chart_20, 1, 0)
        Me.Tbl_Graphs.Controls.Add(Me.Chart_15, 0, 0)
        Me.Tbl_Graphs.Controls.Add(Me.Chart_30, 0, 1)
        Me.Tbl_Graphs.Controls.Add(Me.Chart_40, 1, 1)
        Me.Tbl_Graphs.Dock = System.Windows.Forms.DockStyle.Right
        Me.Tbl_Graphs.Location = New System.Drawing.Point(-100, 22)
        Me.Tbl_Graphs.Name = "Tbl_Graphs"
        Me.Tbl_Graphs.RowCount = 2
        Me.Tbl_Graphs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tbl_Graphs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.Tbl_Graphs.Size = New System.Drawing.Size(600, 402)
        Me.Tbl_Graphs.TabIndex = 5
        '
        'Chart_20
        '
        ChartArea8.AxisX.LineColor = System.Drawing.Color.Silver
        ChartArea8.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea8.AxisX.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea8.AxisY.LineColor = System.Drawing.Color.Silver
        ChartArea8.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea8.AxisY.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea8.BorderColor = System.Drawing.Color.Silver
        ChartArea8.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea8.Name = "ChartArea1"
        Me.Chart_20.ChartAreas.Add(ChartArea8)
        Me.Chart_20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart_20.Location = New System.Drawing.Point(304, 5)
        Me.Chart_20.Name = "Chart_20"
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Color = System.Drawing.Color.Black
        Series2.Name = "Esp_1"
        Series3.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Color = System.Drawing.Color.Red
        Series3.Name = "Esp_2"
        Series16.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series16.ChartArea = "ChartArea1"
        Series16.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series16.Color = System.Drawing.Color.Blue
        Series16.Name = "Esp_3"
        Me.Chart_20.Series.Add(Series2)
        Me.Chart_20.Series.Add(Series3)
        Me.Chart_20.Series.Add(Series16)
        Me.Chart_20.Size = New System.Drawing.Size(291, 192)
        Me.Chart_20.TabIndex = 1
        Me.Chart_20.Text = "Chart2"
        Title9.Name = "Title1"
        Title9.Text = "Q = 2.0"
        Me.Chart_20.Titles.Add(Title9)
        '
        'Chart_15
        '
        ChartArea5.AxisX.LineColor = System.Drawing.Color.Silver
        ChartArea5.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea5.AxisX.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea5.AxisY.LineColor = System.Drawing.Color.Silver
        ChartArea5.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea5.AxisY.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea5.BorderColor = System.Drawing.Color.Silver
        ChartArea5.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea5.Name = "ChartArea1"
        Me.Chart_15.ChartAreas.Add(ChartArea5)
        Me.Chart_15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart_15.Location = New System.Drawing.Point(5, 5)
        Me.Chart_15.Name = "Chart_15"
        Series18.ChartArea = "ChartArea1"
        Series18.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series18.Color = System.Drawing.Color.Black
        Series18.IsVisibleInLegend = False
        Series18.Name = "Esp_1"
        Series5.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series5.Color = System.Drawing.Color.Red
        Series5.IsVisibleInLegend = False
        Series5.Name = "Esp_2"
        Series12.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series12.ChartArea = "ChartArea1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series12.Color = System.Drawing.Color.Blue
        Series12.Name = "Esp_3"
        Me.Chart_15.Series.Add(Series18)
        Me.Chart_15.Series.Add(Series5)
        Me.Chart_15.Series.Add(Series12)
        Me.Chart_15.Size = New System.Drawing.Size(291, 192)
        Me.Chart_15.TabIndex = 0
        Me.Chart_15.Text = "Chart1"
        Title7.Name = "Title1"
        Title7.Text = "Q = 1.5"
        Me.Chart_15.Titles.Add(Title7)
        '
        'Chart_30
        '
        ChartArea1.AxisX.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisX.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1.AxisY.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea1.BorderColor = System.Drawing.Color.Silver
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.Name = "ChartArea1"
        Me.Chart_30.ChartAreas.Add(ChartArea1)
        Me.Chart_30.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart_30.Location = New System.Drawing.Point(5, 205)
        Me.Chart_30.Name = "Chart_30"
        Series13.ChartArea = "ChartArea1"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series13.Color = System.Drawing.Color.Black
        Series13.Name = "Esp_1"
        Series14.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series14.ChartArea = "ChartArea1"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series14.Color = System.Drawing.Color.Red
        Series14.Name = "Esp_2"
        Series15.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series15.ChartArea = "ChartArea1"
        Series15.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series15.Color = System.Drawing.Color.Blue
        Series15.Name = "Esp_3"
        Me.Chart_30.Series.Add(Series13)
        Me.Chart_30.Series.Add(Series14)
        Me.Chart_30.Series.Add(Series15)
        Me.Chart_30.Size = New System.Drawing.Size(291, 192)
        Me.Chart_30.TabIndex = 2
        Me.Chart_30.Text = "Chart3"
        Title4.Name = "Title1"
        Title4.Text = "Q = 3.0"
        Me.Chart_30.Titles.Add(Title4)
        '
        'Chart_40
        '
        ChartArea1_1.AxisX.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.AxisX.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.AxisY.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.AxisY.MajorGrid.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.AxisY.MajorTickMark.LineColor = System.Drawing.Color.Silver
        ChartArea1_1.BorderColor = System.Drawing.Color.Silver
        ChartArea1_1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1_1.Name = "ChartArea1"
        Me.Chart_40.ChartAreas.Add(ChartArea1_1)
        Me.Chart_40.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart_40.Location = New System.Drawing.Point(304, 205)
        Me.Chart_40.Name = "Chart_40"
        Series19.ChartArea = "ChartArea1"
        Series19.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series19.Color = System.Drawing.Color.Black
        Series19.Name = "Esp_1"
        Series20.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series20.ChartArea = "ChartArea1"
        Series20.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series20.Color = System.Drawing.Color.Red
        Series20.Name = "Esp_2"
        Series21.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        Series21.ChartArea = "ChartArea1"
        Series21.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series21.Color = System.Drawing.Color.Blue
        Series21.Name = "Esp_3"
        Me.Chart_40.Series.Add(Series19)
        Me.Chart_40.Series.Add(Series20)
        Me.Chart_40.Series.Add(Series21)
        Me.Chart_40.Size = New System.Drawing.Size(291, 192)
        Me.Chart_40.TabIndex = 3
        Me.Chart_40.Text = "Chart4"
        Title6.Name = "Title1"
        Title6.Text = "Q = 4.0"
        Me.Chart_40.Titles.Add(Title6)
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AutoSize = True
        Me.TableLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.CausesValidation = False
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel_Mapa, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Table_Options, 0, 0)
        Me.TableLayoutPanel1.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(36, 22)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 20)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 22, 0, 0)
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(660, 809)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Panel_Mapa
        '
        Me.Panel_Mapa.Controls.Add(Lb_Line)
        Me.Panel_Mapa.Controls.Add(Me.CDMX_MapV)
        Me.Panel_Mapa.Controls.Add(Me.SS_Mapa)
        Me.Panel_Mapa.Location = New System.Drawing.Point(0, 240)
        Me.Panel_Mapa.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel_Mapa.MinimumSize = New System.Drawing.Size(300, 325)
        Me.Panel_Mapa.Name = "Panel_Mapa"
        Me.Panel_Mapa.Size = New System.Drawing.Size(660, 569)
        Me.Panel_Mapa.TabIndex = 4
        '
        'CDMX_MapV
        '
        Me.CDMX_MapV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CDMX_MapV.Estado.DataFileName = "DF_Nodo.txt"
        Me.CDMX_MapV.Estado.Selected = True
        Me.CDMX_MapV.Location = New System.Drawing.Point(0, 0)
        Me.CDMX_MapV.MapaPosition = New System.Drawing.Point(57, 16)
        Me.CDMX_MapV.MapaSize = New System.Drawing.Size(583, 499)
        Me.CDMX_MapV.Margin = New System.Windows.Forms.Padding(2)
        Me.CDMX_MapV.Name = "CDMX_MapV"
        Me.CDMX_MapV.ResourceFolderName = "Mapa"
        Me.CDMX_MapV.SeleccionHabilitada = True
        Me.CDMX_MapV.ShowAllMunicipios = False
        Me.CDMX_MapV.Size = New System.Drawing.Size(660, 547)
        Me.CDMX_MapV.TabIndex = 1
        '
        'SS_Mapa
        '
        Me.SS_Mapa.BackColor = System.Drawing.SystemColors.MenuBar
        Me.SS_Mapa.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SS_Mapa.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SS_Label01, Me.SS_01_Coord, Me.TSS_Lb_Doomy, Me.TSS_Lb_menor, Me.TSS_Lb_Img, Me.TSS_Lb_mayor})
        Me.SS_Mapa.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.SS_Mapa.Location = New System.Drawing.Point(0, 547)
        Me.SS_Mapa.Name = "SS_Mapa"
        Me.SS_Mapa.Size = New System.Drawing.Size(660, 22)
        Me.SS_Mapa.SizingGrip = False
        Me.SS_Mapa.TabIndex = 2
        '
        'SS_Label01
        '
        Me.SS_Label01.Name = "SS_Label01"
        Me.SS_Label01.Size = New System.Drawing.Size(75, 15)
        Me.SS_Label01.Text = "Coordenada:"
        '
        'SS_01_Coord
        '
        Me.SS_01_Coord.Name = "SS_01_Coord"
        Me.SS_01_Coord.Size = New System.Drawing.Size(55, 15)
        Me.SS_01_Coord.Text = "0.00, 0.00"
        '
        'TSS_Lb_menor
        '
        Me.TSS_Lb_menor.Name = "TSS_Lb_menor"
        Me.TSS_Lb_menor.Size = New System.Drawing.Size(107, 15)
        Me.TSS_Lb_menor.Text = "Lomas (Ts <= 0.5s)"
        '
        'TSS_Lb_Img
        '
        Me.TSS_Lb_Img.AutoSize = False
        Me.TSS_Lb_Img.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TSS_Lb_Img.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSS_Lb_Img.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TSS_Lb_Img.Name = "TSS_Lb_Img"
        Me.TSS_Lb_Img.Size = New System.Drawing.Size(100, 17)
        Me.TSS_Lb_Img.Text = "Aquí va la imágen"
        '
        'TSS_Lb_mayor
        '
        Me.TSS_Lb_mayor.Name = "TSS_Lb_mayor"
        Me.TSS_Lb_mayor.Size = New System.Drawing.Size(157, 15)
        Me.TSS_Lb_mayor.Text = "(Ts > 0.5s) Transición y Lago"
        '
        'Table_Options
        '
        Me.Table_Options.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Table_Options.BackColor = System.Drawing.Color.White
        Me.Table_Options.ColumnCount = 2
        Me.Table_Options.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.Table_Options.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Table_Options.Controls.Add(Me.CBox_SelOp, 0, 0)
        Me.Table_Options.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.Table_Options.Dock = System.Windows.Forms.DockStyle.Top
        Me.Table_Options.Location = New System.Drawing.Point(0, 22)
        Me.Table_Options.Margin = New System.Windows.Forms.Padding(0)
        Me.Table_Options.Name = "Table_Options"
        Me.Table_Options.RowCount = 1
        Me.Table_Options.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.Table_Options.Size = New System.Drawing.Size(660, 218)
        Me.Table_Options.TabIndex = 0
        '
        'CBox_SelOp
        '
        Me.CBox_SelOp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_SelOp.Location = New System.Drawing.Point(3, 4)
        Me.CBox_SelOp.Margin = New System.Windows.Forms.Padding(3, 4, 3, 6)
        Me.CBox_SelOp.Name = "CBox_SelOp"
        Me.CBox_SelOp.Size = New System.Drawing.Size(121, 21)
        Me.CBox_SelOp.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Flow_Dir, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Flow_Coord, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.ChBox_SelDot, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(127, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(533, 182)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'Flow_Dir
        '
        Me.Flow_Dir.AutoSize = True
        Me.Flow_Dir.BackColor = System.Drawing.Color.White
        Me.Flow_Dir.Controls.Add(Me.CBox_Municipio)
        Me.Flow_Dir.Controls.Add(Me.Txt_Calle)
        Me.Flow_Dir.Controls.Add(Me.Txt_Numero)
        Me.Flow_Dir.Controls.Add(Me.Txt_Colonia)
        Me.Flow_Dir.Controls.Add(Me.Txt_CodigoPostal)
        Me.Flow_Dir.Controls.Add(Me.CB_Buscar)
        Me.Flow_Dir.Controls.Add(Me.CBox_Results)
        Me.Flow_Dir.Controls.Add(Me.Panel_OneResult)
        Me.Flow_Dir.Dock = System.Windows.Forms.DockStyle.Top
        Me.Flow_Dir.Location = New System.Drawing.Point(0, 70)
        Me.Flow_Dir.Margin = New System.Windows.Forms.Padding(0)
        Me.Flow_Dir.Name = "Flow_Dir"
        Me.Flow_Dir.Padding = New System.Windows.Forms.Padding(6, 12, 0, 0)
        Me.Flow_Dir.Size = New System.Drawing.Size(533, 94)
        Me.Flow_Dir.TabIndex = 2
        '
        'CBox_Municipio
        '
        Me.CBox_Municipio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Flow_Dir.SetFlowBreak(Me.CBox_Municipio, True)
        Me.CBox_Municipio.FormattingEnabled = True
        Me.CBox_Municipio.Items.AddRange(New Object() {"Álvaro Obregón", "Azcapotzalco", "Benito Juárez", "Coyoacán", "Cuajimalpa de Morelos", "Cuauhtémoc", "Gustavo A. Madero", "Iztacalco", "Iztapalapa", "Magdalena Contreras", "Miguel Hidalgo", "Milpa Alta", "Tláhuac", "Tlalpan", "Venustiano Carranza", "Xochimilco"})
        Me.CBox_Municipio.Location = New System.Drawing.Point(6, 16)
        Me.CBox_Municipio.Margin = New System.Windows.Forms.Padding(0, 4, 3, 0)
        Me.CBox_Municipio.Name = "CBox_Municipio"
        Me.CBox_Municipio.Size = New System.Drawing.Size(150, 21)
        Me.CBox_Municipio.TabIndex = 0
        '
        'Txt_Calle
        '
        Me.Txt_Calle.Location = New System.Drawing.Point(6, 44)
        Me.Txt_Calle.Margin = New System.Windows.Forms.Padding(0, 6, 4, 0)
        Me.Txt_Calle.Name = "Txt_Calle"
        Me.Txt_Calle.Size = New System.Drawing.Size(150, 20)
        Me.Txt_Calle.TabIndex = 1
        Me.Txt_Calle.waterColor = System.Drawing.Color.DimGray
        Me.Txt_Calle.waterText = "Calle"
        '
        'Txt_Numero
        '
        Me.Txt_Numero.Location = New System.Drawing.Point(160, 44)
        Me.Txt_Numero.Margin = New System.Windows.Forms.Padding(0, 6, 4, 0)
        Me.Txt_Numero.Name = "Txt_Numero"
        Me.Txt_Numero.Size = New System.Drawing.Size(100, 20)
        Me.Txt_Numero.TabIndex = 2
        Me.Txt_Numero.waterColor = System.Drawing.Color.DimGray
        Me.Txt_Numero.waterText = "Número"
        '
        'Txt_Colonia
        '
        Me.Txt_Colonia.Location = New System.Drawing.Point(264, 44)
        Me.Txt_Colonia.Margin = New System.Windows.Forms.Padding(0, 6, 4, 0)
        Me.Txt_Colonia.Name = "Txt_Colonia"
        Me.Txt_Colonia.Size = New System.Drawing.Size(150, 20)
        Me.Txt_Colonia.TabIndex = 3
        Me.Txt_Colonia.waterColor = System.Drawing.Color.DimGray
        Me.Txt_Colonia.waterText = "Colonia"
        '
        'Txt_CodigoPostal
        '
        Me.Txt_CodigoPostal.Location = New System.Drawing.Point(418, 44)
        Me.Txt_CodigoPostal.Margin = New System.Windows.Forms.Padding(0, 6, 4, 0)
        Me.Txt_CodigoPostal.Name = "Txt_CodigoPostal"
        Me.Txt_CodigoPostal.Size = New System.Drawing.Size(100, 20)
        Me.Txt_CodigoPostal.TabIndex = 4
        Me.Txt_CodigoPostal.waterColor = System.Drawing.Color.DimGray
        Me.Txt_CodigoPostal.waterText = "Código Postal"
        '
        'CB_Buscar
        '
        Me.CB_Buscar.AutoSize = True
        Me.CB_Buscar.Location = New System.Drawing.Point(6, 68)
        Me.CB_Buscar.Margin = New System.Windows.Forms.Padding(0, 4, 4, 0)
        Me.CB_Buscar.Name = "CB_Buscar"
        Me.CB_Buscar.Size = New System.Drawing.Size(62, 23)
        Me.CB_Buscar.TabIndex = 5
        Me.CB_Buscar.Text = "Buscar"
        Me.CB_Buscar.UseVisualStyleBackColor = True
        '
        'CBox_Results
        '
        Me.CBox_Results.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_Results.FormattingEnabled = True
        Me.CBox_Results.Location = New System.Drawing.Point(72, 70)
        Me.CBox_Results.Margin = New System.Windows.Forms.Padding(0, 6, 4, 3)
        Me.CBox_Results.Name = "CBox_Results"
        Me.CBox_Results.Size = New System.Drawing.Size(151, 21)
        Me.CBox_Results.TabIndex = 6
        Me.CBox_Results.Visible = False
        '
        'Panel_OneResult
        '
        Me.Panel_OneResult.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_OneResult.Controls.Add(Me.Txt_OneResult)
        Me.Panel_OneResult.Location = New System.Drawing.Point(227, 70)
        Me.Panel_OneResult.Margin = New System.Windows.Forms.Padding(0, 6, 4, 3)
        Me.Panel_OneResult.Name = "Panel_OneResult"
        Me.Panel_OneResult.Padding = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Panel_OneResult.Size = New System.Drawing.Size(200, 21)
        Me.Panel_OneResult.TabIndex = 8
        '
        'Txt_OneResult
        '
        Me.Txt_OneResult.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_OneResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_OneResult.Location = New System.Drawing.Point(3, 3)
        Me.Txt_OneResult.Margin = New System.Windows.Forms.Padding(0)
        Me.Txt_OneResult.Name = "Txt_OneResult"
        Me.Txt_OneResult.ReadOnly = True
        Me.Txt_OneResult.Size = New System.Drawing.Size(194, 13)
        Me.Txt_OneResult.TabIndex = 7
        Me.Txt_OneResult.Text = "[Sin resultados]"
        '
        'Flow_Coord
        '
        Me.Flow_Coord.AutoSize = True
        Me.Flow_Coord.Controls.Add(Me.CB_Current)
        Me.Flow_Coord.Controls.Add(Me.CB_Modificar)
        Me.Flow_Coord.Controls.Add(Me.Flow_Longitud)
        Me.Flow_Coord.Controls.Add(Me.Flow_Latitud)
        Me.Flow_Coord.Controls.Add(Me.CB_CoordMoreLess)
        Me.Flow_Coord.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.Flow_Coord.Location = New System.Drawing.Point(0, 29)
        Me.Flow_Coord.Margin = New System.Windows.Forms.Padding(0)
        Me.Flow_Coord.Name = "Flow_Coord"
        Me.Flow_Coord.Padding = New System.Windows.Forms.Padding(0, 12, 0, 0)
        Me.Flow_Coord.Size = New System.Drawing.Size(472, 41)
        Me.Flow_Coord.TabIndex = 1
        '
        'CB_Current
        '
        Me.CB_Current.AutoSize = True
        Me.CB_Current.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CB_Current.Location = New System.Drawing.Point(422, 15)
        Me.CB_Current.Name = "CB_Current"
        Me.CB_Current.Size = New System.Drawing.Size(47, 23)
        Me.CB_Current.TabIndex = 4
        Me.CB_Current.Text = "Actual"
        Me.CB_Current.UseVisualStyleBackColor = True
        '
        'CB_Modificar
        '
        Me.CB_Modificar.AutoSize = True
        Me.CB_Modificar.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CB_Modificar.Location = New System.Drawing.Point(361, 15)
        Me.CB_Modificar.Name = "CB_Modificar"
        Me.CB_Modificar.Size = New System.Drawing.Size(55, 23)
        Me.CB_Modificar.TabIndex = 3
        Me.CB_Modificar.Text = "Cambiar"
        Me.CB_Modificar.UseVisualStyleBackColor = True
        '
        'CB_CoordMoreLess
        '
        Me.CB_CoordMoreLess.AutoSize = True
        Me.CB_CoordMoreLess.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CB_CoordMoreLess.Location = New System.Drawing.Point(3, 15)
        Me.CB_CoordMoreLess.Name = "CB_CoordMoreLess"
        Me.CB_CoordMoreLess.Size = New System.Drawing.Size(20, 23)
        Me.CB_CoordMoreLess.TabIndex = 0
        Me.CB_CoordMoreLess.Text = "-"
        Me.CB_CoordMoreLess.UseVisualStyleBackColor = True
        '
        'ChBox_SelDot
        '
        Me.ChBox_SelDot.Appearance = System.Windows.Forms.Appearance.Button
        Me.ChBox_SelDot.AutoSize = True
        Me.ChBox_SelDot.Location = New System.Drawing.Point(3, 3)
        Me.ChBox_SelDot.Name = "ChBox_SelDot"
        Me.ChBox_SelDot.Size = New System.Drawing.Size(117, 23)
        Me.ChBox_SelDot.TabIndex = 0
        Me.ChBox_SelDot.Text = "Seleccionar en mapa"
        Me.ChBox_SelDot.UseVisualStyleBackColor = True
        '
        'Uper_Menu
        '
        Me.Uper_Menu.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Uper_Menu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.Uper_Menu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_01, Me.Tsm_06, Me.Tsm_04, Me.Tsm_02, Me.Tsm_03, Me.Tsm_05})
        Me.Uper_Menu.Location = New System.Drawing.Point(0, 0)
        Me.Uper_Menu.Name = "Uper_Menu"
        Me.Uper_Menu.Size = New System.Drawing.Size(1430, 24)
        Me.Uper_Menu.TabIndex = 0
        Me.Uper_Menu.Text = "MenuStrip1"
        '
        'Tsm_01
        '
        Me.Tsm_01.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_01_Cerrar})
        Me.Tsm_01.Name = "Tsm_01"
        Me.Tsm_01.ShortcutKeyDisplayString = ""
        Me.Tsm_01.Size = New System.Drawing.Size(60, 20)
        Me.Tsm_01.Text = "&Archivo"
        '
        'Tsm_01_Cerrar
        '
        Me.Tsm_01_Cerrar.Name = "Tsm_01_Cerrar"
        Me.Tsm_01_Cerrar.ShortcutKeyDisplayString = "Alt+F4"
        Me.Tsm_01_Cerrar.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.Tsm_01_Cerrar.Size = New System.Drawing.Size(138, 22)
        Me.Tsm_01_Cerrar.Text = "&Salir"
        '
        'Tsm_04
        '
        Me.Tsm_04.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_04_Sel})
        Me.Tsm_04.Name = "Tsm_04"
        Me.Tsm_04.Size = New System.Drawing.Size(84, 20)
        Me.Tsm_04.Text = "&Coordenada"
        '
        'Tsm_04_Sel
        '
        Me.Tsm_04_Sel.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_04_sel_punto, Me.Tsm_04_sel_coord, Me.Tsm_04_sel_dir})
        Me.Tsm_04_Sel.Name = "Tsm_04_Sel"
        Me.Tsm_04_Sel.Size = New System.Drawing.Size(145, 22)
        Me.Tsm_04_Sel.Text = "&Selección por"
        '
        'Tsm_04_sel_punto
        '
        Me.Tsm_04_sel_punto.Name = "Tsm_04_sel_punto"
        Me.Tsm_04_sel_punto.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.Tsm_04_sel_punto.Size = New System.Drawing.Size(213, 22)
        Me.Tsm_04_sel_punto.Text = "&Punto"
        '
        'Tsm_04_sel_coord
        '
        Me.Tsm_04_sel_coord.Name = "Tsm_04_sel_coord"
        Me.Tsm_04_sel_coord.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.Tsm_04_sel_coord.Size = New System.Drawing.Size(213, 22)
        Me.Tsm_04_sel_coord.Text = "&Coordenada"
        '
        'Tsm_04_sel_dir
        '
        Me.Tsm_04_sel_dir.Name = "Tsm_04_sel_dir"
        Me.Tsm_04_sel_dir.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
            Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.Tsm_04_sel_dir.Size = New System.Drawing.Size(213, 22)
        Me.Tsm_04_sel_dir.Text = "&Dirección"
        '
        'Tsm_02
        '
        Me.Tsm_02.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_02_Exportar, Me.Tsm_02_Vairacion, Me.Tsm_02_Compara})
        Me.Tsm_02.Name = "Tsm_02"
        Me.Tsm_02.Size = New System.Drawing.Size(64, 20)
        Me.Tsm_02.Text = "E&spectro"
        '
        'Tsm_02_Exportar
        '
        Me.Tsm_02_Exportar.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_02_ArchivoPDF, Me.Tsm_02_ArhivoTexto, Me.Tsm_02_ArchivoComas, Me.Tsm_02_MasOp})
        Me.Tsm_02_Exportar.Name = "Tsm_02_Exportar"
        Me.Tsm_02_Exportar.Size = New System.Drawing.Size(166, 22)
        Me.Tsm_02_Exportar.Text = "&Exportar"
        '
        'Tsm_02_ArchivoPDF
        '
        Me.Tsm_02_ArchivoPDF.Name = "Tsm_02_ArchivoPDF"
        Me.Tsm_02_ArchivoPDF.Size = New System.Drawing.Size(329, 22)
        Me.Tsm_02_ArchivoPDF.Text = "Archivo &PDF"
        '
        'Tsm_02_ArhivoTexto
        '
        Me.Tsm_02_ArhivoTexto.Name = "Tsm_02_ArhivoTexto"
        Me.Tsm_02_ArhivoTexto.Size = New System.Drawing.Size(329, 22)
        Me.Tsm_02_ArhivoTexto.Text = "Archivo de &texto separado por tabulaciones (.txt)"
        '
        'Tsm_02_ArchivoComas
        '
        Me.Tsm_02_ArchivoComas.Name = "Tsm_02_ArchivoComas"
        Me.Tsm_02_ArchivoComas.Size = New System.Drawing.Size(329, 22)
        Me.Tsm_02_ArchivoComas.Text = "Archivo separado por &comas (.CSV)"
        '
        'Tsm_02_MasOp
        '
        Me.Tsm_02_MasOp.Name = "Tsm_02_MasOp"
        Me.Tsm_02_MasOp.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.Tsm_02_MasOp.Size = New System.Drawing.Size(329, 22)
        Me.Tsm_02_MasOp.Text = "Más &opciones..."
        '
        'Tsm_02_Vairacion
        '
        Me.Tsm_02_Vairacion.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_02_InterBi, Me.Tsm_02_varTs, Me.Tsm_02_varc, Me.Tsm_02_vara0, Me.Tsm_02_vark})
        Me.Tsm_02_Vairacion.Name = "Tsm_02_Vairacion"
        Me.Tsm_02_Vairacion.Size = New System.Drawing.Size(166, 22)
        Me.Tsm_02_Vairacion.Text = "&Mostrar variación"
        '
        'Tsm_02_InterBi
        '
        Me.Tsm_02_InterBi.Checked = True
        Me.Tsm_02_InterBi.CheckOnClick = True
        Me.Tsm_02_InterBi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Tsm_02_InterBi.Name = "Tsm_02_InterBi"
        Me.Tsm_02_InterBi.Size = New System.Drawing.Size(302, 22)
        Me.Tsm_02_InterBi.Text = "Interpolación Bilineal"
        '
        'Tsm_02_varTs
        '
        Me.Tsm_02_varTs.CheckOnClick = True
        Me.Tsm_02_varTs.Name = "Tsm_02_varTs"
        Me.Tsm_02_varTs.Size = New System.Drawing.Size(302, 22)
        Me.Tsm_02_varTs.Text = "Periodo"
        '
        'Tsm_02_varc
        '
        Me.Tsm_02_varc.CheckOnClick = True
        Me.Tsm_02_varc.Name = "Tsm_02_varc"
        Me.Tsm_02_varc.Size = New System.Drawing.Size(302, 22)
        Me.Tsm_02_varc.Text = "Coeficiente c"
        '
        'Tsm_02_vara0
        '
        Me.Tsm_02_vara0.CheckOnClick = True
        Me.Tsm_02_vara0.Name = "Tsm_02_vara0"
        Me.Tsm_02_vara0.Size = New System.Drawing.Size(302, 22)
        Me.Tsm_02_vara0.Text = "Aceleración máxima del terreno"
        '
        'Tsm_02_vark
        '
        Me.Tsm_02_vark.Name = "Tsm_02_vark"
        Me.Tsm_02_vark.Size = New System.Drawing.Size(302, 22)
        Me.Tsm_02_vark.Text = "Coeficiente de relación de desplazamientos"
        '
        'Tsm_02_Compara
        '
        Me.Tsm_02_Compara.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_02_Com_04ApA, Me.Tsm_02_Com_04Zona, Me.Tsm_02_Com_Todo, Me.Tsm_02_Com_Nada})
        Me.Tsm_02_Compara.Name = "Tsm_02_Compara"
        Me.Tsm_02_Compara.Size = New System.Drawing.Size(166, 22)
        Me.Tsm_02_Compara.Text = "&Comparación"
        '
        'Tsm_02_Com_04ApA
        '
        Me.Tsm_02_Com_04ApA.CheckOnClick = True
        Me.Tsm_02_Com_04ApA.Name = "Tsm_02_Com_04ApA"
        Me.Tsm_02_Com_04ApA.Size = New System.Drawing.Size(207, 22)
        Me.Tsm_02_Com_04ApA.Text = "vs NTCDS 2004 Ap. A"
        '
        'Tsm_02_Com_04Zona
        '
        Me.Tsm_02_Com_04Zona.CheckOnClick = True
        Me.Tsm_02_Com_04Zona.Name = "Tsm_02_Com_04Zona"
        Me.Tsm_02_Com_04Zona.Size = New System.Drawing.Size(207, 22)
        Me.Tsm_02_Com_04Zona.Text = "vs NTCDS 2004 Zonas"
        '
        'Tsm_02_Com_Todo
        '
        Me.Tsm_02_Com_Todo.Name = "Tsm_02_Com_Todo"
        Me.Tsm_02_Com_Todo.Size = New System.Drawing.Size(207, 22)
        Me.Tsm_02_Com_Todo.Text = "Todas las comparaciones"
        '
        'Tsm_02_Com_Nada
        '
        Me.Tsm_02_Com_Nada.Name = "Tsm_02_Com_Nada"
        Me.Tsm_02_Com_Nada.Size = New System.Drawing.Size(207, 22)
        Me.Tsm_02_Com_Nada.Text = "Ninguna comparación"
        '
        'Tsm_03
        '
        Me.Tsm_03.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_03_MostrarMuni, Me.Tsm_03_DivLomas, Me.Tsm_03_CentrarMapa, Me.Tsm_03_PosIni})
        Me.Tsm_03.Name = "Tsm_03"
        Me.Tsm_03.Size = New System.Drawing.Size(49, 20)
        Me.Tsm_03.Text = "&Mapa"
        '
        'Tsm_03_MostrarMuni
        '
        Me.Tsm_03_MostrarMuni.Checked = True
        Me.Tsm_03_MostrarMuni.CheckOnClick = True
        Me.Tsm_03_MostrarMuni.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Tsm_03_MostrarMuni.Name = "Tsm_03_MostrarMuni"
        Me.Tsm_03_MostrarMuni.Size = New System.Drawing.Size(250, 22)
        Me.Tsm_03_MostrarMuni.Text = "Mostrar los &municipios"
        '
        'Tsm_03_DivLomas
        '
        Me.Tsm_03_DivLomas.Checked = True
        Me.Tsm_03_DivLomas.CheckOnClick = True
        Me.Tsm_03_DivLomas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Tsm_03_DivLomas.Name = "Tsm_03_DivLomas"
        Me.Tsm_03_DivLomas.Size = New System.Drawing.Size(250, 22)
        Me.Tsm_03_DivLomas.Text = "Mostrar la división de &lomas"
        '
        'Tsm_03_CentrarMapa
        '
        Me.Tsm_03_CentrarMapa.Name = "Tsm_03_CentrarMapa"
        Me.Tsm_03_CentrarMapa.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.Tsm_03_CentrarMapa.Size = New System.Drawing.Size(250, 22)
        Me.Tsm_03_CentrarMapa.Text = "&Centrar mapa"
        '
        'Tsm_03_PosIni
        '
        Me.Tsm_03_PosIni.Name = "Tsm_03_PosIni"
        Me.Tsm_03_PosIni.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D0), System.Windows.Forms.Keys)
        Me.Tsm_03_PosIni.Size = New System.Drawing.Size(250, 22)
        Me.Tsm_03_PosIni.Text = "Regresar a posición &inicial"
        '
        'Tsm_05
        '
        Me.Tsm_05.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_05_About})
        Me.Tsm_05.Name = "Tsm_05"
        Me.Tsm_05.Size = New System.Drawing.Size(53, 20)
        Me.Tsm_05.Text = "Ay&uda"
        '
        'Tsm_05_About
        '
        Me.Tsm_05_About.Name = "Tsm_05_About"
        Me.Tsm_05_About.Size = New System.Drawing.Size(160, 22)
        Me.Tsm_05_About.Text = "&Acerca de SASID"
        '
        'Flow_01
        '
        Me.Flow_01.AutoScroll = True
        Me.Flow_01.AutoScrollMinSize = New System.Drawing.Size(0, 918)
        Me.Flow_01.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Flow_01.Controls.Add(Me.MyFlow_0)
        Me.Flow_01.Controls.Add(Me.TableLayoutPanel1)
        Me.Flow_01.Controls.Add(Me.MyFlow_1)
        Me.Flow_01.Controls.Add(Me.Flow_Graph)
        Me.Flow_01.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Flow_01.Location = New System.Drawing.Point(0, 24)
        Me.Flow_01.Name = "Flow_01"
        Me.Flow_01.Padding = New System.Windows.Forms.Padding(0, 22, 0, 3)
        Me.Flow_01.Size = New System.Drawing.Size(1430, 797)
        Me.Flow_01.TabIndex = 1
        '
        'MyFlow_0
        '
        Me.MyFlow_0.BackColor = System.Drawing.Color.Silver
        Me.MyFlow_0.CausesValidation = False
        Me.MyFlow_0.Location = New System.Drawing.Point(3, 25)
        Me.MyFlow_0.Name = "MyFlow_0"
        Me.MyFlow_0.Size = New System.Drawing.Size(30, 100)
        Me.MyFlow_0.TabIndex = 2
        '
        'MyFlow_1
        '
        Me.MyFlow_1.BackColor = System.Drawing.Color.Silver
        Me.MyFlow_1.CausesValidation = False
        Me.MyFlow_1.Location = New System.Drawing.Point(699, 25)
        Me.MyFlow_1.Name = "MyFlow_1"
        Me.MyFlow_1.Size = New System.Drawing.Size(30, 100)
        Me.MyFlow_1.TabIndex = 3
        '
        'SS_Main
        '
        Me.SS_Main.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SS_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SS_Main_Label01, Me.SS_Main_CoordSel, Me.SS_Lb_Doomy, Me.SS_Lb_Mallas})
        Me.SS_Main.Location = New System.Drawing.Point(0, 821)
        Me.SS_Main.Name = "SS_Main"
        Me.SS_Main.Size = New System.Drawing.Size(1430, 22)
        Me.SS_Main.TabIndex = 2
        Me.SS_Main.Text = "StatusStrip1"
        '
        'SS_Main_Label01
        '
        Me.SS_Main_Label01.Name = "SS_Main_Label01"
        Me.SS_Main_Label01.Size = New System.Drawing.Size(146, 17)
        Me.SS_Main_Label01.Text = "Coordenada seleccionada:"
        '
        'SS_Main_CoordSel
        '
        Me.SS_Main_CoordSel.Name = "SS_Main_CoordSel"
        Me.SS_Main_CoordSel.Size = New System.Drawing.Size(55, 17)
        Me.SS_Main_CoordSel.Text = "0.00, 0.00"
        '
        'SS_Lb_Doomy
        '
        Me.SS_Lb_Doomy.Name = "SS_Lb_Doomy"
        Me.SS_Lb_Doomy.Size = New System.Drawing.Size(1154, 17)
        Me.SS_Lb_Doomy.Spring = True
        '
        'SS_Lb_Mallas
        '
        Me.SS_Lb_Mallas.Name = "SS_Lb_Mallas"
        Me.SS_Lb_Mallas.Size = New System.Drawing.Size(60, 17)
        Me.SS_Lb_Mallas.Text = "m: 000000"
        '
        'Tsm_06
        '
        Me.Tsm_06.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tsm_06_Undo, Me.Tsm_06_Redo})
        Me.Tsm_06.Name = "Tsm_06"
        Me.Tsm_06.Size = New System.Drawing.Size(58, 20)
        Me.Tsm_06.Text = "E&dición"
        '
        'Tsm_06_Undo
        '
        Me.Tsm_06_Undo.Name = "Tsm_06_Undo"
        Me.Tsm_06_Undo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.Tsm_06_Undo.Size = New System.Drawing.Size(163, 22)
        Me.Tsm_06_Undo.Text = "&Deshacer"
        '
        'Tsm_06_Redo
        '
        Me.Tsm_06_Redo.Name = "Tsm_06_Redo"
        Me.Tsm_06_Redo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.Tsm_06_Redo.Size = New System.Drawing.Size(163, 22)
        Me.Tsm_06_Redo.Text = "&Rehacer"
        '
        'SASID_A
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1430, 843)
        Me.Controls.Add(Me.Flow_01)
        Me.Controls.Add(Me.SS_Main)
        Me.Controls.Add(Me.Uper_Menu)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.Uper_Menu
        Me.MinimumSize = New System.Drawing.Size(500, 496)
        Me.Name = "SASID_A"
        Me.Text = "SASID"
        Me.Flow_Latitud.ResumeLayout(False)
        Me.Flow_Latitud.PerformLayout()
        Me.Flow_Longitud.ResumeLayout(False)
        Me.Flow_Longitud.PerformLayout()
        Me.Flow_Graph.ResumeLayout(False)
        Me.Flow_Graph.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.Flow_EspOptions.ResumeLayout(False)
        Me.Flow_EspOptions.PerformLayout()
        Me.TablePanel_4.ResumeLayout(False)
        Me.TablePanel_4.PerformLayout()
        CType(Me.DataView_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_GraphData.ResumeLayout(False)
        Me.Panel_GraphData.PerformLayout()
        CType(Me.Graf_1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Space.ResumeLayout(False)
        CType(Me.DataView_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tbl_Graphs.ResumeLayout(False)
        CType(Me.Chart_20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart_15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart_30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart_40, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel_Mapa.ResumeLayout(False)
        Me.Panel_Mapa.PerformLayout()
        Me.SS_Mapa.ResumeLayout(False)
        Me.SS_Mapa.PerformLayout()
        Me.Table_Options.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.Flow_Dir.ResumeLayout(False)
        Me.Flow_Dir.PerformLayout()
        Me.Panel_OneResult.ResumeLayout(False)
        Me.Panel_OneResult.PerformLayout()
        Me.Flow_Coord.ResumeLayout(False)
        Me.Flow_Coord.PerformLayout()
        Me.Uper_Menu.ResumeLayout(False)
        Me.Uper_Menu.PerformLayout()
        Me.Flow_01.ResumeLayout(False)
        Me.Flow_01.PerformLayout()
        Me.SS_Main.ResumeLayout(False)
        Me.SS_Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
