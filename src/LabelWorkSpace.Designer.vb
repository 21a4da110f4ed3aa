<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelWorkSpace
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ConvertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.lblNewRow = New System.Windows.Forms.Label
        Me.LabelPanel1 = New MelteLio.ActiveX.LabelPanel
        Me.Ruler2 = New MelteLio.ActiveX.Ruler
        Me.Ruler1 = New MelteLio.ActiveX.Ruler
        Me.ContextMenuStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ConvertToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(117, 70)
        '
        'LoadToolStripMenuItem
        '
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        Me.LoadToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.LoadToolStripMenuItem.Text = "Load"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.PrintToolStripMenuItem.Text = "Print"
        '
        'ConvertToolStripMenuItem
        '
        Me.ConvertToolStripMenuItem.Name = "ConvertToolStripMenuItem"
        Me.ConvertToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.ConvertToolStripMenuItem.Text = "Convert"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'lblNewRow
        '
        Me.lblNewRow.AutoSize = True
        Me.lblNewRow.BackColor = System.Drawing.Color.White
        Me.lblNewRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewRow.ForeColor = System.Drawing.Color.Gray
        Me.lblNewRow.Location = New System.Drawing.Point(282, 20)
        Me.lblNewRow.Name = "lblNewRow"
        Me.lblNewRow.Size = New System.Drawing.Size(449, 24)
        Me.lblNewRow.TabIndex = 8
        Me.lblNewRow.Text = "Enter data above and label preview will appear here."
        Me.lblNewRow.Visible = False
        '
        'LabelPanel1
        '
        Me.LabelPanel1.BackColor = System.Drawing.Color.White
        Me.LabelPanel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.LabelPanel1.Location = New System.Drawing.Point(317, 123)
        Me.LabelPanel1.Name = "LabelPanel1"
        Me.LabelPanel1.Size = New System.Drawing.Size(469, 150)
        Me.LabelPanel1.TabIndex = 12
        '
        'Ruler2
        '
        Me.Ruler2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Ruler2.BackColor = System.Drawing.Color.DarkGray
        Me.Ruler2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Ruler2.ForeColor = System.Drawing.Color.White
        Me.Ruler2.Location = New System.Drawing.Point(16, 12)
        Me.Ruler2.Name = "Ruler2"
        Me.Ruler2.Orientation = Ruler.OrientationEnum.Vertical
        Me.Ruler2.Size = New System.Drawing.Size(20, 332)
        Me.Ruler2.TabIndex = 10
        '
        'Ruler1
        '
        Me.Ruler1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Ruler1.BackColor = System.Drawing.Color.DarkGray
        Me.Ruler1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Ruler1.ForeColor = System.Drawing.Color.White
        Me.Ruler1.Location = New System.Drawing.Point(30, 344)
        Me.Ruler1.Name = "Ruler1"
        Me.Ruler1.Orientation = Ruler.OrientationEnum.Horizontal
        Me.Ruler1.Size = New System.Drawing.Size(1094, 18)
        Me.Ruler1.TabIndex = 11
        '
        'LabelWorkSpace
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Maroon
        Me.Controls.Add(Me.lblNewRow)
        Me.Controls.Add(Me.LabelPanel1)
        Me.Controls.Add(Me.Ruler2)
        Me.Controls.Add(Me.Ruler1)
        Me.DoubleBuffered = True
        Me.Name = "LabelWorkSpace"
        Me.Size = New System.Drawing.Size(1159, 424)
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblNewRow As System.Windows.Forms.Label
    Friend WithEvents Ruler2 As MelteLio.ActiveX.Ruler
    Friend WithEvents Ruler1 As MelteLio.ActiveX.Ruler
    Friend WithEvents LabelPanel1 As MelteLio.ActiveX.LabelPanel

End Class
