<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class sp_SASID_A
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(sp_SASID_A))
        Me.MainLayoutTable = New System.Windows.Forms.TableLayoutPanel()
        Me.Lb_Prog = New System.Windows.Forms.Label()
        Me.Lb_Version = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MainLayoutTable.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainLayoutTable
        '
        Me.MainLayoutTable.ColumnCount = 2
        Me.MainLayoutTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayoutTable.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.MainLayoutTable.Controls.Add(Me.Lb_Prog, 0, 1)
        Me.MainLayoutTable.Controls.Add(Me.Lb_Version, 1, 1)
        Me.MainLayoutTable.Controls.Add(Me.PictureBox1, 0, 0)
        Me.MainLayoutTable.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayoutTable.Location = New System.Drawing.Point(0, 0)
        Me.MainLayoutTable.Name = "MainLayoutTable"
        Me.MainLayoutTable.RowCount = 2
        Me.MainLayoutTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 250.0!))
        Me.MainLayoutTable.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayoutTable.Size = New System.Drawing.Size(498, 298)
        Me.MainLayoutTable.TabIndex = 0
        '
        'Lb_Prog
        '
        Me.Lb_Prog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Prog.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Prog.Location = New System.Drawing.Point(20, 252)
        Me.Lb_Prog.Margin = New System.Windows.Forms.Padding(20, 2, 2, 2)
        Me.Lb_Prog.Name = "Lb_Prog"
        Me.Lb_Prog.Size = New System.Drawing.Size(227, 44)
        Me.Lb_Prog.TabIndex = 0
        Me.Lb_Prog.Text = "Cargando"
        Me.Lb_Prog.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Version
        '
        Me.Lb_Version.AutoSize = True
        Me.Lb_Version.CausesValidation = False
        Me.Lb_Version.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lb_Version.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Version.Location = New System.Drawing.Point(269, 252)
        Me.Lb_Version.Margin = New System.Windows.Forms.Padding(20, 2, 20, 2)
        Me.Lb_Version.Name = "Lb_Version"
        Me.Lb_Version.Size = New System.Drawing.Size(209, 44)
        Me.Lb_Version.TabIndex = 1
        Me.Lb_Version.Text = "Version: 0.0"
        Me.Lb_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Lb_Version.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.MainLayoutTable.SetColumnSpan(Me.PictureBox1, 2)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(492, 244)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'sp_SASID_A
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(498, 298)
        Me.ControlBox = False
        Me.Controls.Add(Me.MainLayoutTable)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "sp_SASID"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.MainLayoutTable.ResumeLayout(False)
        Me.MainLayoutTable.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainLayoutTable As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Lb_Prog As System.Windows.Forms.Label
    Friend WithEvents Lb_Version As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
