<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Design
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Design))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.lblDataStatus = New System.Windows.Forms.Label
        Me.btnColor = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.butConnect = New System.Windows.Forms.Button
        Me.butSave = New System.Windows.Forms.Button
        Me.butImport = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.lblTotals = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.chkPrintAll = New System.Windows.Forms.CheckBox
        Me.LabelWorkSpace1 = New MelteLio.ActiveX.LabelWorkSpace
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(0, 30)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(1000, 302)
        Me.DataGridView1.TabIndex = 4
        Me.DataGridView1.TabStop = False
        '
        'lblDataStatus
        '
        Me.lblDataStatus.AutoSize = True
        Me.lblDataStatus.BackColor = System.Drawing.Color.DimGray
        Me.lblDataStatus.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDataStatus.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataStatus.ForeColor = System.Drawing.Color.White
        Me.lblDataStatus.Location = New System.Drawing.Point(17, 4)
        Me.lblDataStatus.Name = "lblDataStatus"
        Me.lblDataStatus.Size = New System.Drawing.Size(135, 19)
        Me.lblDataStatus.TabIndex = 23
        Me.lblDataStatus.Text = "Enter Label Data"
        '
        'btnColor
        '
        Me.btnColor.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnColor.Location = New System.Drawing.Point(582, 2)
        Me.btnColor.Name = "btnColor"
        Me.btnColor.Size = New System.Drawing.Size(77, 24)
        Me.btnColor.TabIndex = 1
        Me.btnColor.TabStop = False
        Me.btnColor.Text = "Palettes"
        Me.btnColor.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnClear.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClear.Location = New System.Drawing.Point(746, 2)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(78, 24)
        Me.btnClear.TabIndex = 2
        Me.btnClear.TabStop = False
        Me.btnClear.Text = "Clear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'butConnect
        '
        Me.butConnect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butConnect.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butConnect.Location = New System.Drawing.Point(912, 2)
        Me.butConnect.Name = "butConnect"
        Me.butConnect.Size = New System.Drawing.Size(78, 24)
        Me.butConnect.TabIndex = 3
        Me.butConnect.TabStop = False
        Me.butConnect.Text = "Connect"
        Me.butConnect.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butSave.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butSave.Location = New System.Drawing.Point(664, 2)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(77, 24)
        Me.butSave.TabIndex = 24
        Me.butSave.TabStop = False
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'butImport
        '
        Me.butImport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butImport.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butImport.Location = New System.Drawing.Point(830, 2)
        Me.butImport.Name = "butImport"
        Me.butImport.Size = New System.Drawing.Size(77, 24)
        Me.butImport.TabIndex = 25
        Me.butImport.TabStop = False
        Me.butImport.Text = "Import"
        Me.butImport.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "*.xlsx"
        Me.OpenFileDialog1.Filter = "Data Files|*.dat|Text Files|*.txt|Comma Seperated|*.csv|Excel 2007|*.xlsx|Excel|*" & _
            ".xls"
        '
        'lblTotals
        '
        Me.lblTotals.BackColor = System.Drawing.Color.DarkGray
        Me.lblTotals.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotals.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotals.ForeColor = System.Drawing.Color.White
        Me.lblTotals.Location = New System.Drawing.Point(0, 340)
        Me.lblTotals.Name = "lblTotals"
        Me.lblTotals.Padding = New System.Windows.Forms.Padding(100, 0, 0, 0)
        Me.lblTotals.Size = New System.Drawing.Size(1000, 28)
        Me.lblTotals.TabIndex = 26
        Me.lblTotals.Text = "Label1"
        Me.lblTotals.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(422, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 14)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Search:"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(468, 4)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(96, 20)
        Me.txtSearch.TabIndex = 28
        '
        'chkPrintAll
        '
        Me.chkPrintAll.AutoSize = True
        Me.chkPrintAll.BackColor = System.Drawing.Color.DarkGray
        Me.chkPrintAll.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintAll.ForeColor = System.Drawing.Color.White
        Me.chkPrintAll.Location = New System.Drawing.Point(18, 346)
        Me.chkPrintAll.Name = "chkPrintAll"
        Me.chkPrintAll.Size = New System.Drawing.Size(70, 19)
        Me.chkPrintAll.TabIndex = 29
        Me.chkPrintAll.Text = "Print All"
        Me.chkPrintAll.UseVisualStyleBackColor = False
        '
        'LabelWorkSpace1
        '
        Me.LabelWorkSpace1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelWorkSpace1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LabelWorkSpace1.BackColor = System.Drawing.Color.Maroon
        Me.LabelWorkSpace1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.LabelWorkSpace1.ChangedColIndex = 0
        Me.LabelWorkSpace1.ElementTable = Nothing
        Me.LabelWorkSpace1.Location = New System.Drawing.Point(0, 376)
        Me.LabelWorkSpace1.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelWorkSpace1.Name = "LabelWorkSpace1"
        Me.LabelWorkSpace1.Padding = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelWorkSpace1.PrintSizeLabelBitmap = Nothing
        Me.LabelWorkSpace1.Size = New System.Drawing.Size(1000, 246)
        Me.LabelWorkSpace1.TabIndex = 30
        '
        'Design
        '
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.LabelWorkSpace1)
        Me.Controls.Add(Me.chkPrintAll)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.butImport)
        Me.Controls.Add(Me.butSave)
        Me.Controls.Add(Me.butConnect)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnColor)
        Me.Controls.Add(Me.lblDataStatus)
        Me.Controls.Add(Me.lblTotals)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Design"
        Me.Size = New System.Drawing.Size(1016, 630)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents lblDataStatus As System.Windows.Forms.Label
    Friend WithEvents btnColor As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents butConnect As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents butImport As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblTotals As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents chkPrintAll As System.Windows.Forms.CheckBox
    Friend WithEvents LabelWorkSpace1 As MelteLio.ActiveX.LabelWorkSpace

End Class
