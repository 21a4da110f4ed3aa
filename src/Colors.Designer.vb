<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Colors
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
        Me.panColors = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.radNumber = New System.Windows.Forms.RadioButton
        Me.radLetter = New System.Windows.Forms.RadioButton
        Me.radLatin = New System.Windows.Forms.RadioButton
        Me.radYear = New System.Windows.Forms.RadioButton
        Me.radMonth = New System.Windows.Forms.RadioButton
        Me.radDirect = New System.Windows.Forms.RadioButton
        Me.lblColorTypes = New System.Windows.Forms.Label
        Me.cmbColorPalette = New System.Windows.Forms.ComboBox
        Me.btnLoadDefault = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnPublish = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkSharedPalette = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'panColors
        '
        Me.panColors.AutoScroll = True
        Me.panColors.BackColor = System.Drawing.Color.White
        Me.panColors.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.panColors.Location = New System.Drawing.Point(16, 106)
        Me.panColors.Name = "panColors"
        Me.panColors.Size = New System.Drawing.Size(558, 344)
        Me.panColors.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(16, 70)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(558, 35)
        Me.Panel1.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(280, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 15)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Hex"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(416, 13)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Palette"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(354, 13)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 15)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Stripes"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(212, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 15)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Blue"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(152, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(41, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Green"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(92, 13)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Red"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Match Key"
        '
        'radNumber
        '
        Me.radNumber.AutoSize = True
        Me.radNumber.Checked = True
        Me.radNumber.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radNumber.Location = New System.Drawing.Point(120, 41)
        Me.radNumber.Name = "radNumber"
        Me.radNumber.Size = New System.Drawing.Size(76, 20)
        Me.radNumber.TabIndex = 13
        Me.radNumber.TabStop = True
        Me.radNumber.Text = "Number"
        Me.radNumber.UseVisualStyleBackColor = True
        '
        'radLetter
        '
        Me.radLetter.AutoSize = True
        Me.radLetter.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radLetter.Location = New System.Drawing.Point(198, 41)
        Me.radLetter.Name = "radLetter"
        Me.radLetter.Size = New System.Drawing.Size(62, 20)
        Me.radLetter.TabIndex = 14
        Me.radLetter.TabStop = True
        Me.radLetter.Text = "Letter"
        Me.radLetter.UseVisualStyleBackColor = True
        '
        'radLatin
        '
        Me.radLatin.AutoSize = True
        Me.radLatin.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radLatin.Location = New System.Drawing.Point(262, 41)
        Me.radLatin.Name = "radLatin"
        Me.radLatin.Size = New System.Drawing.Size(85, 20)
        Me.radLatin.TabIndex = 15
        Me.radLatin.TabStop = True
        Me.radLatin.Text = "European"
        Me.radLatin.UseVisualStyleBackColor = True
        '
        'radYear
        '
        Me.radYear.AutoSize = True
        Me.radYear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radYear.Location = New System.Drawing.Point(344, 41)
        Me.radYear.Name = "radYear"
        Me.radYear.Size = New System.Drawing.Size(55, 20)
        Me.radYear.TabIndex = 14
        Me.radYear.TabStop = True
        Me.radYear.Text = "Year"
        Me.radYear.UseVisualStyleBackColor = True
        '
        'radMonth
        '
        Me.radMonth.AutoSize = True
        Me.radMonth.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radMonth.Location = New System.Drawing.Point(401, 41)
        Me.radMonth.Name = "radMonth"
        Me.radMonth.Size = New System.Drawing.Size(64, 20)
        Me.radMonth.TabIndex = 14
        Me.radMonth.TabStop = True
        Me.radMonth.Text = "Month"
        Me.radMonth.UseVisualStyleBackColor = True
        '
        'radDirect
        '
        Me.radDirect.AutoSize = True
        Me.radDirect.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.radDirect.Location = New System.Drawing.Point(467, 41)
        Me.radDirect.Name = "radDirect"
        Me.radDirect.Size = New System.Drawing.Size(63, 20)
        Me.radDirect.TabIndex = 14
        Me.radDirect.TabStop = True
        Me.radDirect.Text = "Direct"
        Me.radDirect.UseVisualStyleBackColor = True
        '
        'lblColorTypes
        '
        Me.lblColorTypes.AutoSize = True
        Me.lblColorTypes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblColorTypes.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColorTypes.Location = New System.Drawing.Point(20, 44)
        Me.lblColorTypes.Name = "lblColorTypes"
        Me.lblColorTypes.Size = New System.Drawing.Size(89, 15)
        Me.lblColorTypes.TabIndex = 16
        Me.lblColorTypes.Text = "Palette Types: "
        '
        'cmbColorPalette
        '
        Me.cmbColorPalette.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbColorPalette.FormattingEnabled = True
        Me.cmbColorPalette.Location = New System.Drawing.Point(14, 24)
        Me.cmbColorPalette.Name = "cmbColorPalette"
        Me.cmbColorPalette.Size = New System.Drawing.Size(197, 23)
        Me.cmbColorPalette.TabIndex = 17
        '
        'btnLoadDefault
        '
        Me.btnLoadDefault.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoadDefault.Location = New System.Drawing.Point(218, 22)
        Me.btnLoadDefault.Name = "btnLoadDefault"
        Me.btnLoadDefault.Size = New System.Drawing.Size(78, 26)
        Me.btnLoadDefault.TabIndex = 19
        Me.btnLoadDefault.Text = "Load"
        Me.btnLoadDefault.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImport.Location = New System.Drawing.Point(320, 22)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(226, 26)
        Me.btnImport.TabIndex = 20
        Me.btnImport.Text = "Import a Palette from TQ7 Color File"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "*.col"
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "Color Files|*.col"
        '
        'btnPublish
        '
        Me.btnPublish.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPublish.Location = New System.Drawing.Point(18, 24)
        Me.btnPublish.Name = "btnPublish"
        Me.btnPublish.Size = New System.Drawing.Size(208, 26)
        Me.btnPublish.TabIndex = 23
        Me.btnPublish.Text = "Publish Current Palette"
        Me.btnPublish.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnPublish)
        Me.GroupBox1.Controls.Add(Me.chkSharedPalette)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 538)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(554, 62)
        Me.GroupBox1.TabIndex = 24
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Publish Shared Palette for this Design"
        '
        'chkSharedPalette
        '
        Me.chkSharedPalette.AutoSize = True
        Me.chkSharedPalette.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSharedPalette.Location = New System.Drawing.Point(238, 28)
        Me.chkSharedPalette.Name = "chkSharedPalette"
        Me.chkSharedPalette.Size = New System.Drawing.Size(312, 19)
        Me.chkSharedPalette.TabIndex = 0
        Me.chkSharedPalette.Text = "Always use published shared palette for this design."
        Me.chkSharedPalette.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnLoadDefault)
        Me.GroupBox2.Controls.Add(Me.cmbColorPalette)
        Me.GroupBox2.Controls.Add(Me.btnImport)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 464)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(554, 62)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select or Import a Starter Palette"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Location = New System.Drawing.Point(18, 14)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(55, 18)
        Me.lblStatus.TabIndex = 27
        Me.lblStatus.Text = "Label9"
        '
        'Colors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblColorTypes)
        Me.Controls.Add(Me.radDirect)
        Me.Controls.Add(Me.radMonth)
        Me.Controls.Add(Me.radYear)
        Me.Controls.Add(Me.radLatin)
        Me.Controls.Add(Me.radLetter)
        Me.Controls.Add(Me.radNumber)
        Me.Controls.Add(Me.panColors)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Colors"
        Me.Size = New System.Drawing.Size(593, 618)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents panColors As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents radNumber As System.Windows.Forms.RadioButton
    Friend WithEvents radLetter As System.Windows.Forms.RadioButton
    Friend WithEvents radLatin As System.Windows.Forms.RadioButton
    Friend WithEvents radYear As System.Windows.Forms.RadioButton
    Friend WithEvents radMonth As System.Windows.Forms.RadioButton
    Friend WithEvents radDirect As System.Windows.Forms.RadioButton
    Friend WithEvents lblColorTypes As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbColorPalette As System.Windows.Forms.ComboBox
    Friend WithEvents btnLoadDefault As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnPublish As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSharedPalette As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
