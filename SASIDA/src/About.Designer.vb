<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class About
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(About))
        Me.Tbl_01 = New System.Windows.Forms.TableLayoutPanel()
        Me.PBox_Icon = New System.Windows.Forms.PictureBox()
        Me.Tbl_02_Info = New System.Windows.Forms.TableLayoutPanel()
        Me.Lb_Version = New System.Windows.Forms.Label()
        Me.Lb_Description = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Tbl_01.SuspendLayout()
        CType(Me.PBox_Icon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tbl_02_Info.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tbl_01
        '
        Me.Tbl_01.ColumnCount = 2
        Me.Tbl_01.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 300.0!))
        Me.Tbl_01.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_01.Controls.Add(Me.PBox_Icon, 0, 0)
        Me.Tbl_01.Controls.Add(Me.Tbl_02_Info, 1, 0)
        Me.Tbl_01.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tbl_01.Location = New System.Drawing.Point(0, 0)
        Me.Tbl_01.Name = "Tbl_01"
        Me.Tbl_01.RowCount = 2
        Me.Tbl_01.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.Tbl_01.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_01.Size = New System.Drawing.Size(584, 231)
        Me.Tbl_01.TabIndex = 0
        '
        'PBox_Icon
        '
        Me.PBox_Icon.BackColor = System.Drawing.Color.White
        Me.PBox_Icon.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PBox_Icon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBox_Icon.Location = New System.Drawing.Point(0, 0)
        Me.PBox_Icon.Margin = New System.Windows.Forms.Padding(0)
        Me.PBox_Icon.Name = "PBox_Icon"
        Me.PBox_Icon.Size = New System.Drawing.Size(300, 200)
        Me.PBox_Icon.TabIndex = 0
        Me.PBox_Icon.TabStop = False
        '
        'Tbl_02_Info
        '
        Me.Tbl_02_Info.BackColor = System.Drawing.Color.White
        Me.Tbl_02_Info.ColumnCount = 1
        Me.Tbl_02_Info.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_02_Info.Controls.Add(Me.Lb_Version, 0, 1)
        Me.Tbl_02_Info.Controls.Add(Me.Lb_Description, 0, 2)
        Me.Tbl_02_Info.Controls.Add(Me.PictureBox1, 0, 1)
        Me.Tbl_02_Info.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tbl_02_Info.Location = New System.Drawing.Point(300, 0)
        Me.Tbl_02_Info.Margin = New System.Windows.Forms.Padding(0)
        Me.Tbl_02_Info.Name = "Tbl_02_Info"
        Me.Tbl_02_Info.RowCount = 3
        Me.Tbl_02_Info.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.Tbl_02_Info.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.Tbl_02_Info.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.Tbl_02_Info.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_02_Info.Size = New System.Drawing.Size(284, 200)
        Me.Tbl_02_Info.TabIndex = 1
        '
        'Lb_Version
        '
        Me.Lb_Version.AutoSize = True
        Me.Lb_Version.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Version.Location = New System.Drawing.Point(0, 57)
        Me.Lb_Version.Margin = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.Lb_Version.Name = "Lb_Version"
        Me.Lb_Version.Size = New System.Drawing.Size(63, 16)
        Me.Lb_Version.TabIndex = 1
        Me.Lb_Version.Text = "[Version]"
        '
        'Lb_Description
        '
        Me.Lb_Description.AutoSize = True
        Me.Lb_Description.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Description.Location = New System.Drawing.Point(0, 85)
        Me.Lb_Description.Margin = New System.Windows.Forms.Padding(0, 6, 0, 6)
        Me.Lb_Description.Name = "Lb_Description"
        Me.Lb_Description.Size = New System.Drawing.Size(251, 16)
        Me.Lb_Description.TabIndex = 2
        Me.Lb_Description.Text = "Sistema de Acciones Sísmicas de Diseño"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Location = New System.Drawing.Point(0, 20)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(0, 0, 0, 6)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(107, 25)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'About
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 231)
        Me.Controls.Add(Me.Tbl_01)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Acerca de SASID"
        Me.Tbl_01.ResumeLayout(False)
        CType(Me.PBox_Icon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tbl_02_Info.ResumeLayout(False)
        Me.Tbl_02_Info.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tbl_01 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PBox_Icon As System.Windows.Forms.PictureBox
    Friend WithEvents Tbl_02_Info As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Lb_Version As System.Windows.Forms.Label
    Friend WithEvents Lb_Description As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
