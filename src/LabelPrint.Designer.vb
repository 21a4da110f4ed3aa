<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelPrint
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
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblCount = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.nupStart = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.butLoadSettings = New System.Windows.Forms.Button
        Me.cmbStock = New System.Windows.Forms.ComboBox
        Me.cmbPrinterType = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.panPrintArea = New System.Windows.Forms.Panel
        Me.pbPrint = New System.Windows.Forms.PictureBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.chkLabelOutlines = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.nupVert = New System.Windows.Forms.NumericUpDown
        Me.nupTop = New System.Windows.Forms.NumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.nupLeft = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        CType(Me.nupStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.panPrintArea.SuspendLayout()
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.nupVert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.lblCount)
        Me.Panel2.Controls.Add(Me.Label7)
        Me.Panel2.Controls.Add(Me.nupStart)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.Label9)
        Me.Panel2.Location = New System.Drawing.Point(46, 195)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(307, 112)
        Me.Panel2.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCount.Location = New System.Drawing.Point(136, 72)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(16, 16)
        Me.lblCount.TabIndex = 42
        Me.lblCount.Text = "1"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Maroon
        Me.Label7.Location = New System.Drawing.Point(12, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(199, 19)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Starting Label and Count"
        '
        'nupStart
        '
        Me.nupStart.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nupStart.Location = New System.Drawing.Point(131, 38)
        Me.nupStart.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupStart.Name = "nupStart"
        Me.nupStart.ReadOnly = True
        Me.nupStart.Size = New System.Drawing.Size(49, 23)
        Me.nupStart.TabIndex = 36
        Me.nupStart.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(13, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 15)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Starting Label"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(13, 72)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(98, 15)
        Me.Label9.TabIndex = 41
        Me.Label9.Text = "Labels per Page"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.Add(Me.butLoadSettings)
        Me.Panel4.Controls.Add(Me.cmbStock)
        Me.Panel4.Controls.Add(Me.cmbPrinterType)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Controls.Add(Me.Label11)
        Me.Panel4.Controls.Add(Me.Label15)
        Me.Panel4.Location = New System.Drawing.Point(46, 36)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(307, 144)
        Me.Panel4.TabIndex = 0
        '
        'butLoadSettings
        '
        Me.butLoadSettings.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butLoadSettings.Location = New System.Drawing.Point(100, 102)
        Me.butLoadSettings.Name = "butLoadSettings"
        Me.butLoadSettings.Size = New System.Drawing.Size(179, 31)
        Me.butLoadSettings.TabIndex = 44
        Me.butLoadSettings.Text = "Load Suggested Settings"
        Me.butLoadSettings.UseVisualStyleBackColor = True
        '
        'cmbStock
        '
        Me.cmbStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStock.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbStock.FormattingEnabled = True
        Me.cmbStock.Location = New System.Drawing.Point(158, 67)
        Me.cmbStock.Name = "cmbStock"
        Me.cmbStock.Size = New System.Drawing.Size(121, 23)
        Me.cmbStock.TabIndex = 43
        '
        'cmbPrinterType
        '
        Me.cmbPrinterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrinterType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmbPrinterType.FormattingEnabled = True
        Me.cmbPrinterType.Items.AddRange(New Object() {"Inkjet", "Laser"})
        Me.cmbPrinterType.Location = New System.Drawing.Point(158, 37)
        Me.cmbPrinterType.Name = "cmbPrinterType"
        Me.cmbPrinterType.Size = New System.Drawing.Size(121, 23)
        Me.cmbPrinterType.TabIndex = 42
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label10.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Maroon
        Me.Label10.Location = New System.Drawing.Point(12, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(202, 19)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "TAB Label Stock Settings"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Black
        Me.Label11.Location = New System.Drawing.Point(13, 39)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(98, 15)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "Your Printer Type"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.Color.White
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(13, 69)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(137, 15)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "Available Stock Settings"
        '
        'panPrintArea
        '
        Me.panPrintArea.BackColor = System.Drawing.Color.LightGray
        Me.panPrintArea.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panPrintArea.Controls.Add(Me.pbPrint)
        Me.panPrintArea.Location = New System.Drawing.Point(462, 16)
        Me.panPrintArea.Name = "panPrintArea"
        Me.panPrintArea.Size = New System.Drawing.Size(416, 532)
        Me.panPrintArea.TabIndex = 6
        '
        'pbPrint
        '
        Me.pbPrint.BackColor = System.Drawing.Color.White
        Me.pbPrint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPrint.Location = New System.Drawing.Point(20, 19)
        Me.pbPrint.Name = "pbPrint"
        Me.pbPrint.Size = New System.Drawing.Size(302, 417)
        Me.pbPrint.TabIndex = 4
        Me.pbPrint.TabStop = False
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel6.Controls.Add(Me.chkLabelOutlines)
        Me.Panel6.Controls.Add(Me.Label12)
        Me.Panel6.Controls.Add(Me.Label13)
        Me.Panel6.Controls.Add(Me.Label14)
        Me.Panel6.Controls.Add(Me.nupVert)
        Me.Panel6.Controls.Add(Me.nupTop)
        Me.Panel6.Controls.Add(Me.Label8)
        Me.Panel6.Controls.Add(Me.nupLeft)
        Me.Panel6.Controls.Add(Me.Label4)
        Me.Panel6.Controls.Add(Me.Label3)
        Me.Panel6.Controls.Add(Me.Label16)
        Me.Panel6.Location = New System.Drawing.Point(46, 322)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(307, 172)
        Me.Panel6.TabIndex = 0
        '
        'chkLabelOutlines
        '
        Me.chkLabelOutlines.AutoSize = True
        Me.chkLabelOutlines.Location = New System.Drawing.Point(40, 138)
        Me.chkLabelOutlines.Name = "chkLabelOutlines"
        Me.chkLabelOutlines.Size = New System.Drawing.Size(134, 19)
        Me.chkLabelOutlines.TabIndex = 56
        Me.chkLabelOutlines.Text = "Print Label Outlines"
        Me.chkLabelOutlines.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(189, 106)
        Me.Label12.Name = "Label12"
        Me.Label12.Padding = New System.Windows.Forms.Padding(8, 6, 8, 9)
        Me.Label12.Size = New System.Drawing.Size(96, 29)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = "1/10 millimeters"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.White
        Me.Label13.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(189, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Padding = New System.Windows.Forms.Padding(8, 6, 8, 9)
        Me.Label13.Size = New System.Drawing.Size(96, 29)
        Me.Label13.TabIndex = 54
        Me.Label13.Text = "1/10 millimeters"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.White
        Me.Label14.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Black
        Me.Label14.Location = New System.Drawing.Point(189, 75)
        Me.Label14.Name = "Label14"
        Me.Label14.Padding = New System.Windows.Forms.Padding(8, 6, 8, 9)
        Me.Label14.Size = New System.Drawing.Size(96, 29)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "1/10 millimeters"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'nupVert
        '
        Me.nupVert.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nupVert.Location = New System.Drawing.Point(134, 104)
        Me.nupVert.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nupVert.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nupVert.Name = "nupVert"
        Me.nupVert.ReadOnly = True
        Me.nupVert.Size = New System.Drawing.Size(49, 23)
        Me.nupVert.TabIndex = 52
        Me.nupVert.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nupTop
        '
        Me.nupTop.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nupTop.Location = New System.Drawing.Point(134, 42)
        Me.nupTop.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nupTop.Minimum = New Decimal(New Integer() {-1000, 0, 0, -2147483648})
        Me.nupTop.Name = "nupTop"
        Me.nupTop.ReadOnly = True
        Me.nupTop.Size = New System.Drawing.Size(49, 23)
        Me.nupTop.TabIndex = 49
        Me.nupTop.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.White
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(15, 106)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(94, 15)
        Me.Label8.TabIndex = 51
        Me.Label8.Text = "Vertical Spacing"
        '
        'nupLeft
        '
        Me.nupLeft.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nupLeft.Location = New System.Drawing.Point(134, 73)
        Me.nupLeft.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.nupLeft.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.nupLeft.Name = "nupLeft"
        Me.nupLeft.ReadOnly = True
        Me.nupLeft.Size = New System.Drawing.Size(49, 23)
        Me.nupLeft.TabIndex = 50
        Me.nupLeft.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(15, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(94, 15)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Top Page Offset"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.White
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(15, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 15)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Left Page Offset"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.Color.White
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.Maroon
        Me.Label16.Location = New System.Drawing.Point(12, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(207, 19)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Page and Label Alignment"
        '
        'LabelPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Controls.Add(Me.Panel6)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.panPrintArea)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LabelPrint"
        Me.Size = New System.Drawing.Size(1000, 680)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.nupStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.panPrintArea.ResumeLayout(False)
        CType(Me.pbPrint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        CType(Me.nupVert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents nupStart As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cmbStock As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPrinterType As System.Windows.Forms.ComboBox
    Friend WithEvents butLoadSettings As System.Windows.Forms.Button
    Friend WithEvents panPrintArea As System.Windows.Forms.Panel
    Friend WithEvents pbPrint As System.Windows.Forms.PictureBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents nupVert As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nupLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents chkLabelOutlines As System.Windows.Forms.CheckBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
