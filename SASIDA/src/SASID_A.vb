' Declares the designer-managed half of a Windows Forms window: fields for its charts, data grids,
' combo boxes, text boxes, menu items, status strips, layout panels, map viewer and background
' worker, plus a few plain fields the rest of the partial class shares. The constructor creates
' the controls through InitializeComponent. Dispose releases the components container before
' handing off to the base Form. Every control field is declared WithEvents, so handlers in this
' class can attach to their events with Handles clauses rather than AddHandler. The plain fields
' start at their default values, Nothing or False, since nothing here assigns them.
Imports MapViewerLibrary
Imports GMaps.GMaps
Imports DrawerLibrary
Imports GMaps.GMaps.Direction
Imports NorvaDex
Imports CustomTextBox

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SASID_A
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent has to run before any other code touches the control fields, because
    ''' until then each one is Nothing; code added to this constructor belongs after the call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure MyBase.Dispose still runs if disposing the container throws,
        ' so the form's own window handle and base resources are released either way.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects may already have been finalized, so the container is only touched on an
            ' explicit Dispose; the IsNot Nothing test covers a form whose designer code created
            ' no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing the same disposing flag through lets the base Form apply the same
            ' managed-versus-finalizer distinction to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents ties any Handles clause in this class to whatever instance the field currently
    ''' holds, so assigning a new control to one of these fields unhooks the old instance and hooks
    ''' the new one automatically.
    ''' </summary>
    Friend WithEvents Graf_1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Txt_Longitud As System.Windows.Forms.TextBox
    Friend WithEvents CB_Modificar As System.Windows.Forms.Button
    Friend WithEvents Txt_Latitud As System.Windows.Forms.TextBox
    ''' <summary>
    ''' DataView_2 and DataView_3 are separate grids; the CInf_ and CData_ text-box column fields
    ''' declared further down are their column objects, held as fields so code can address a column
    ''' directly instead of by index or name.
    ''' </summary>
    Friend WithEvents DataView_2 As System.Windows.Forms.DataGridView
    Friend WithEvents CB_ViewData As System.Windows.Forms.Button
    Friend WithEvents DataView_3 As System.Windows.Forms.DataGridView
    Friend WithEvents Uper_Menu As System.Windows.Forms.MenuStrip
    Friend WithEvents TablePanel_4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CBox_k1_4 As System.Windows.Forms.ComboBox
    Friend WithEvents CBox_Q_4 As System.Windows.Forms.ComboBox
    Friend WithEvents CBox_Irreg_4 As System.Windows.Forms.ComboBox
    Friend WithEvents CBox_Grupo_4 As System.Windows.Forms.ComboBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Flow_01 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MyFlow_0 As System.Windows.Forms.Panel
    Friend WithEvents Flow_Graph As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CBox_SelOp As System.Windows.Forms.ComboBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Panel_GraphData As System.Windows.Forms.Panel
    Friend WithEvents Panel_Space As System.Windows.Forms.Panel
    Friend WithEvents ChBox_SelDot As System.Windows.Forms.CheckBox
    Friend WithEvents SS_Main As System.Windows.Forms.StatusStrip
    Friend WithEvents SS_Mapa As System.Windows.Forms.StatusStrip
    Friend WithEvents ChBox_EPUShow As System.Windows.Forms.CheckBox
    Friend WithEvents Flow_EspOptions As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents CInf_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CInf_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CBox_EligeEsp As System.Windows.Forms.ComboBox
    Friend WithEvents Flow_Coord As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Flow_Dir As System.Windows.Forms.FlowLayoutPanel
    ''' <summary>
    ''' The four address inputs use the CustomTextBox type from the imported library, while the
    ''' latitude and longitude boxes declared above are standard TextBox controls, so the two groups
    ''' can expose different members and events.
    ''' </summary>
    Friend WithEvents Txt_Calle As CustomTextBox.CustomTextBox
    Friend WithEvents Txt_Numero As CustomTextBox.CustomTextBox
    Friend WithEvents Txt_Colonia As CustomTextBox.CustomTextBox
    Friend WithEvents Txt_CodigoPostal As CustomTextBox.CustomTextBox
    Friend WithEvents CBox_Municipio As System.Windows.Forms.ComboBox
    Friend WithEvents CB_Buscar As System.Windows.Forms.Button
    Friend WithEvents CBox_Results As System.Windows.Forms.ComboBox
    Friend WithEvents Tsm_01 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_01_Cerrar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_Exportar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_ArchivoPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_ArhivoTexto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_ArchivoComas As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Typed as the MapViewer control from the imported MapViewerLibrary and, like the other
    ''' fields, declared WithEvents, so the map's own events are reachable through Handles clauses.
    ''' </summary>
    Friend WithEvents CDMX_MapV As MapViewerLibrary.MapViewer
    Friend WithEvents SS_Label01 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SS_01_Coord As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Panel_Mapa As System.Windows.Forms.Panel
    Friend WithEvents SS_Main_Label01 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SS_Main_CoordSel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Table_Options As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Tsm_03 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_03_MostrarMuni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CData_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CData_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Tsm_02_Vairacion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_varTs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_03_CentrarMapa As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_03_PosIni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_03_DivLomas As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_varc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_InterBi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSS_Lb_menor As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSS_Lb_Img As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSS_Lb_mayor As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Tsm_02_vara0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SS_Lb_Doomy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SS_Lb_Mallas As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Tsm_02_vark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tbl_Graphs As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Chart_15 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Chart_20 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Chart_30 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Chart_40 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Tsm_02_Compara As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_Com_04ApA As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_04 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_04_Sel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_04_sel_punto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_04_sel_coord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_04_sel_dir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSS_Lb_Doomy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents MyFlow_1 As System.Windows.Forms.Panel
    Friend WithEvents Tsm_02_Com_04Zona As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_Com_Todo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_02_Com_Nada As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A BackgroundWorker raises DoWork on a thread-pool thread, so a DoWork handler must not read
    ''' or change these controls directly; when RunWorkerAsync is called from the UI thread,
    ''' ProgressChanged and RunWorkerCompleted are raised back on that thread, where updating
    ''' controls is allowed.
    ''' </summary>
    Friend WithEvents BkWk As System.ComponentModel.BackgroundWorker
    Friend WithEvents Flow_Latitud As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Flow_Longitud As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Tsm_02_MasOp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Txt_OneResult As System.Windows.Forms.TextBox
    Friend WithEvents Panel_OneResult As System.Windows.Forms.Panel
    Friend WithEvents CB_CoordMoreLess As System.Windows.Forms.Button
    Friend WithEvents Tsm_05 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_05_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CB_Current As System.Windows.Forms.Button
    Friend WithEvents Tsm_06 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_06_Undo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tsm_06_Redo As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A bare Dim at class level is Private in Visual Basic, so GrafC, CMalla_4 and the other Dim
    ''' fields below are reachable only inside this partial class, and each stays Nothing until
    ''' assigned.
    ''' </summary>
    Dim GrafC As GrafControl
    Dim CMalla_4 As Mallas

    'for maps
    Dim oRequest As GMRequest
    ''' <summary>
    ''' A Boolean field starts as False, so any check made before the first assignment reads False.
    ''' </summary>
    Dim wasDirection As Boolean

    ''' <summary>
    ''' The Global prefix is required because this field shares its name with the imported NorvaDex
    ''' namespace. Inside the class, a bare NorvaDex would resolve to this field rather than the
    ''' namespace, so the type would not be found.
    ''' </summary>
    Private NorvaDex As Global.NorvaDex.Esp

    'coord tbox
    Dim v_NTC_04 As NTC04

    ''' <summary>
    ''' Typed as the base Control class so it can refer to any kind of control on the form; it
    ''' starts as Nothing, so code reading it must handle that case before calling members on it.
    ''' </summary>
    Dim lastActiveCtr As Control

End Class
