<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Export_Esp
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Num_T = New System.Windows.Forms.NumericUpDown()
        Me.Num_deltaT = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ChBox_FPC = New System.Windows.Forms.CheckBox()
        Me.CBox_TipoEspectro = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CBox_FileType = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Txt_FileName = New System.Windows.Forms.TextBox()
        Me.CB_GetFolderName = New System.Windows.Forms.Button()
        Me.CB_Cancelar = New System.Windows.Forms.Button()
        Me.CB_Aceptar = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Dim GrBox_ArchivoInfo As System.Windows.Forms.GroupBox
        Dim Label1 As System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label()
        GrBox_ArchivoInfo = New System.Windows.Forms.GroupBox()
        Dim Label3 As System.Windows.Forms.Label
        Dim TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
        Dim Tbl_Grafica_Data As System.Windows.Forms.TableLayoutPanel
        Tbl_Grafica_Data = New System.Windows.Forms.TableLayoutPanel()
        Label3 = New System.Windows.Forms.Label()
        TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        GrBox_ArchivoInfo.SuspendLayout()
        Tbl_Grafica_Data.SuspendLayout()
        CType(Me.Num_T, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num_deltaT, System.ComponentModel.ISupportInitialize).BeginInit()
        TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.CausesValidation = False
        Label1.Location = New System.Drawing.Point(0, 49)
        Label1.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(46, 13)
        Label1.TabIndex = 2
        Label1.Text = "Archivo:"
        '
        'GrBox_ArchivoInfo
        '
        GrBox_ArchivoInfo.AutoSize = True
        GrBox_ArchivoInfo.CausesValidation = False
        GrBox_ArchivoInfo.Controls.Add(Tbl_Grafica_Data)
        GrBox_ArchivoInfo.Dock = System.Windows.Forms.DockStyle.Top
        GrBox_ArchivoInfo.Location = New System.Drawing.Point(12, 146)
        GrBox_ArchivoInfo.Name = "GrBox_Espectro"
        GrBox_ArchivoInfo.Size = New System.Drawing.Size(350, 94)
        GrBox_ArchivoInfo.TabIndex = 3
        GrBox_ArchivoInfo.TabStop = False
        GrBox_ArchivoInfo.Text = "Espectro"
        '
        'Tbl_Grafica_Data
        '
        Tbl_Grafica_Data.AutoSize = True
        Tbl_Grafica_Data.CausesValidation = False
        Tbl_Grafica_Data.ColumnCount = 3
        Tbl_Grafica_Data.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Tbl_Grafica_Data.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Tbl_Grafica_Data.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Tbl_Grafica_Data.Controls.Add(Me.Label6, 2, 1)
        Tbl_Grafica_Data.Controls.Add(Me.Label4, 0, 1)
        Tbl_Grafica_Data.Controls.Add(Label3, 0, 0)
        Tbl_Grafica_Data.Controls.Add(Me.Label5, 2, 0)
        Tbl_Grafica_Data.Controls.Add(Me.Num_T, 1, 0)
        Tbl_Grafica_Data.Controls.Add(Me.Num_deltaT, 1, 1)
        Tbl_Grafica_Data.Controls.Add(Me.Label8, 0, 2)
        Tbl_Grafica_Data.Controls.Add(Me.ChBox_FPC, 1, 2)
        Tbl_Grafica_Data.Dock = System.Windows.Forms.DockStyle.Top
        Tbl_Grafica_Data.Location = New System.Drawing.Point(3, 16)
        Tbl_Grafica_Data.Margin = New System.Windows.Forms.Padding(3, 0, 6, 6)
        Tbl_Grafica_Data.Name = "Tbl_Grafica_Data"
        Tbl_Grafica_Data.RowCount = 3
        Tbl_Grafica_Data.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Tbl_Grafica_Data.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Tbl_Grafica_Data.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Tbl_Grafica_Data.Size = New System.Drawing.Size(344, 75)
        Tbl_Grafica_Data.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label6.Location = New System.Drawing.Point(320, 33)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0, 0, 12, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(12, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "s"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label4.Location = New System.Drawing.Point(3, 33)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 6, 6)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(155, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Delta del periodo del suelo:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.CausesValidation = False
        Label3.Dock = System.Windows.Forms.DockStyle.Bottom
        Label3.Location = New System.Drawing.Point(3, 7)
        Label3.Margin = New System.Windows.Forms.Padding(3, 0, 6, 6)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(155, 13)
        Label3.TabIndex = 0
        Label3.Text = "Máximo periodo del suelo:"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label5.Location = New System.Drawing.Point(320, 7)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0, 0, 12, 6)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "s"
        '
        'Num_T
        '
        Me.Num_T.DecimalPlaces = 2
        Me.Num_T.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Num_T.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Num_T.Location = New System.Drawing.Point(167, 3)
        Me.Num_T.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.Num_T.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.Num_T.Name = "Num_T"
        Me.Num_T.Size = New System.Drawing.Size(150, 20)
        Me.Num_T.TabIndex = 1
        Me.Num_T.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Num_T.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Num_deltaT
        '
        Me.Num_deltaT.DecimalPlaces = 2
        Me.Num_deltaT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Num_deltaT.Increment = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.Num_deltaT.Location = New System.Drawing.Point(167, 29)
        Me.Num_deltaT.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Num_deltaT.Minimum = New Decimal(New Integer() {5, 0, 0, 131072})
        Me.Num_deltaT.Name = "Num_deltaT"
        Me.Num_deltaT.Size = New System.Drawing.Size(150, 20)
        Me.Num_deltaT.TabIndex = 4
        Me.Num_deltaT.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Num_deltaT.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label8.Location = New System.Drawing.Point(3, 56)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 0, 6, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(155, 13)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Forzar periodos característicos:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ChBox_FPC
        '
        Me.ChBox_FPC.AutoSize = True
        Me.ChBox_FPC.Checked = True
        Me.ChBox_FPC.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChBox_FPC.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ChBox_FPC.Location = New System.Drawing.Point(167, 55)
        Me.ChBox_FPC.Name = "ChBox_FPC"
        Me.ChBox_FPC.Size = New System.Drawing.Size(150, 17)
        Me.ChBox_FPC.TabIndex = 7
        Me.ChBox_FPC.Text = "FPC"
        Me.ChBox_FPC.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        TableLayoutPanel5.AutoSize = True
        TableLayoutPanel5.CausesValidation = False
        TableLayoutPanel5.ColumnCount = 2
        TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 62.5!))
        TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 37.5!))
        TableLayoutPanel5.Controls.Add(Me.CBox_TipoEspectro, 0, 5)
        TableLayoutPanel5.Controls.Add(Me.Label2, 0, 4)
        TableLayoutPanel5.Controls.Add(Me.Label7, 0, 0)
        TableLayoutPanel5.Controls.Add(Me.CBox_FileType, 0, 1)
        TableLayoutPanel5.Controls.Add(Label1, 0, 2)
        TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel4, 0, 3)
        TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Top
        TableLayoutPanel5.Location = New System.Drawing.Point(12, 12)
        TableLayoutPanel5.Name = "TableLayoutPanel5"
        TableLayoutPanel5.RowCount = 6
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        TableLayoutPanel5.Size = New System.Drawing.Size(350, 134)
        TableLayoutPanel5.TabIndex = 0
        '
        'CBox_TipoEspectro
        '
        Me.CBox_TipoEspectro.CausesValidation = False
        Me.CBox_TipoEspectro.Dock = System.Windows.Forms.DockStyle.Top
        Me.CBox_TipoEspectro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_TipoEspectro.FormattingEnabled = True
        Me.CBox_TipoEspectro.Location = New System.Drawing.Point(0, 107)
        Me.CBox_TipoEspectro.Margin = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.CBox_TipoEspectro.Name = "CBox_TipoEspectro"
        Me.CBox_TipoEspectro.Size = New System.Drawing.Size(218, 21)
        Me.CBox_TipoEspectro.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 94)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Exportar el espectro:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(0, 6)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Tipo de archivo:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'CBox_FileType
        '
        Me.CBox_FileType.Dock = System.Windows.Forms.DockStyle.Top
        Me.CBox_FileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBox_FileType.FormattingEnabled = True
        Me.CBox_FileType.Location = New System.Drawing.Point(0, 19)
        Me.CBox_FileType.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.CBox_FileType.Name = "CBox_FileType"
        Me.CBox_FileType.Size = New System.Drawing.Size(218, 21)
        Me.CBox_FileType.TabIndex = 1
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.AutoSize = True
        Me.TableLayoutPanel4.ColumnCount = 2
        TableLayoutPanel5.SetColumnSpan(Me.TableLayoutPanel4, 2)
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.Controls.Add(Me.Txt_FileName, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.CB_GetFolderName, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 62)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(350, 23)
        Me.TableLayoutPanel4.TabIndex = 3
        '
        'Txt_FileName
        '
        Me.Txt_FileName.CausesValidation = False
        Me.Txt_FileName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_FileName.Location = New System.Drawing.Point(0, 2)
        Me.Txt_FileName.Margin = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.Txt_FileName.Name = "Txt_FileName"
        Me.Txt_FileName.Size = New System.Drawing.Size(324, 20)
        Me.Txt_FileName.TabIndex = 0
        '
        'CB_GetFolderName
        '
        Me.CB_GetFolderName.AutoSize = True
        Me.CB_GetFolderName.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CB_GetFolderName.Location = New System.Drawing.Point(324, 0)
        Me.CB_GetFolderName.Margin = New System.Windows.Forms.Padding(0)
        Me.CB_GetFolderName.Name = "CB_GetFolderName"
        Me.CB_GetFolderName.Size = New System.Drawing.Size(26, 23)
        Me.CB_GetFolderName.TabIndex = 1
        Me.CB_GetFolderName.Text = "..."
        Me.CB_GetFolderName.UseVisualStyleBackColor = True
        '
        'CB_Cancelar
        '
        Me.CB_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CB_Cancelar.Location = New System.Drawing.Point(250, 6)
        Me.CB_Cancelar.Margin = New System.Windows.Forms.Padding(0)
        Me.CB_Cancelar.Name = "CB_Cancelar"
        Me.CB_Cancelar.Size = New System.Drawing.Size(100, 23)
        Me.CB_Cancelar.TabIndex = 1
        Me.CB_Cancelar.Text = "Cancelar"
        Me.CB_Cancelar.UseVisualStyleBackColor = True
        '
        'CB_Aceptar
        '
        Me.CB_Aceptar.Location = New System.Drawing.Point(150, 6)
        Me.CB_Aceptar.Margin = New System.Windows.Forms.Padding(0)
        Me.CB_Aceptar.Name = "CB_Aceptar"
        Me.CB_Aceptar.Size = New System.Drawing.Size(100, 23)
        Me.CB_Aceptar.TabIndex = 0
        Me.CB_Aceptar.Text = "&Aceptar"
        Me.CB_Aceptar.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.AutoSize = True
        Me.FlowLayoutPanel1.Controls.Add(Me.CB_Cancelar)
        Me.FlowLayoutPanel1.Controls.Add(Me.CB_Aceptar)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(12, 240)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(350, 35)
        Me.FlowLayoutPanel1.TabIndex = 4
        '
        'Export_Esp
        '
        Me.AcceptButton = Me.CB_Aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CB_Cancelar
        Me.ClientSize = New System.Drawing.Size(374, 286)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(GrBox_ArchivoInfo)
        Me.Controls.Add(TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Export_Esp"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Exportación de espectro"
        GrBox_ArchivoInfo.ResumeLayout(False)
        GrBox_ArchivoInfo.PerformLayout()
        Tbl_Grafica_Data.ResumeLayout(False)
        Tbl_Grafica_Data.PerformLayout()
        CType(Me.Num_T, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num_deltaT, System.ComponentModel.ISupportInitialize).EndInit()
        TableLayoutPanel5.ResumeLayout(False)
        TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Txt_FileName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CBox_TipoEspectro As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CBox_FileType As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Num_T As System.Windows.Forms.NumericUpDown
    Friend WithEvents Num_deltaT As System.Windows.Forms.NumericUpDown
    Friend WithEvents CB_GetFolderName As System.Windows.Forms.Button
    Friend WithEvents CB_Aceptar As System.Windows.Forms.Button
    Friend WithEvents CB_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ChBox_FPC As System.Windows.Forms.CheckBox
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
End Class
