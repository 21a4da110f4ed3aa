<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Crumbs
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
        Me.butCrumb4 = New System.Windows.Forms.Button
        Me.butCrumb3 = New System.Windows.Forms.Button
        Me.butCrumb2 = New System.Windows.Forms.Button
        Me.butCrumb1 = New System.Windows.Forms.Button
        Me.lblInfoOne = New System.Windows.Forms.Label
        Me.lblInfoTwo = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblVer = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'butCrumb4
        '
        Me.butCrumb4.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.butCrumb4.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.butCrumb4.FlatAppearance.BorderSize = 0
        Me.butCrumb4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butCrumb4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCrumb4.ForeColor = System.Drawing.Color.White
        Me.butCrumb4.Location = New System.Drawing.Point(566, 12)
        Me.butCrumb4.Name = "butCrumb4"
        Me.butCrumb4.Size = New System.Drawing.Size(102, 31)
        Me.butCrumb4.TabIndex = 9
        Me.butCrumb4.Text = "PRINT LABELS"
        Me.butCrumb4.UseVisualStyleBackColor = False
        '
        'butCrumb3
        '
        Me.butCrumb3.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.butCrumb3.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.butCrumb3.FlatAppearance.BorderSize = 0
        Me.butCrumb3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butCrumb3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCrumb3.ForeColor = System.Drawing.Color.White
        Me.butCrumb3.Location = New System.Drawing.Point(418, 10)
        Me.butCrumb3.Name = "butCrumb3"
        Me.butCrumb3.Size = New System.Drawing.Size(132, 35)
        Me.butCrumb3.TabIndex = 8
        Me.butCrumb3.Text = "3. PRINT PREVIEW"
        Me.butCrumb3.UseVisualStyleBackColor = False
        '
        'butCrumb2
        '
        Me.butCrumb2.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.butCrumb2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.butCrumb2.FlatAppearance.BorderSize = 0
        Me.butCrumb2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butCrumb2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCrumb2.ForeColor = System.Drawing.Color.White
        Me.butCrumb2.Location = New System.Drawing.Point(267, 10)
        Me.butCrumb2.Name = "butCrumb2"
        Me.butCrumb2.Size = New System.Drawing.Size(135, 35)
        Me.butCrumb2.TabIndex = 1
        Me.butCrumb2.Text = "2. ENTER DATA"
        Me.butCrumb2.UseVisualStyleBackColor = False
        '
        'butCrumb1
        '
        Me.butCrumb1.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.butCrumb1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.butCrumb1.FlatAppearance.BorderSize = 0
        Me.butCrumb1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butCrumb1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCrumb1.ForeColor = System.Drawing.Color.White
        Me.butCrumb1.Location = New System.Drawing.Point(130, 10)
        Me.butCrumb1.Name = "butCrumb1"
        Me.butCrumb1.Size = New System.Drawing.Size(121, 35)
        Me.butCrumb1.TabIndex = 0
        Me.butCrumb1.Text = "1. SELECT LABEL"
        Me.butCrumb1.UseVisualStyleBackColor = False
        '
        'lblInfoOne
        '
        Me.lblInfoOne.AutoSize = True
        Me.lblInfoOne.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfoOne.Location = New System.Drawing.Point(716, 8)
        Me.lblInfoOne.Name = "lblInfoOne"
        Me.lblInfoOne.Size = New System.Drawing.Size(45, 15)
        Me.lblInfoOne.TabIndex = 6
        Me.lblInfoOne.Text = "Label1"
        '
        'lblInfoTwo
        '
        Me.lblInfoTwo.AutoSize = True
        Me.lblInfoTwo.Location = New System.Drawing.Point(716, 23)
        Me.lblInfoTwo.Name = "lblInfoTwo"
        Me.lblInfoTwo.Size = New System.Drawing.Size(39, 14)
        Me.lblInfoTwo.TabIndex = 7
        Me.lblInfoTwo.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(14, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(107, 16)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "PRINT WIZARD"
        '
        'lblVer
        '
        Me.lblVer.AutoSize = True
        Me.lblVer.BackColor = System.Drawing.Color.DarkGray
        Me.lblVer.ForeColor = System.Drawing.Color.White
        Me.lblVer.Location = New System.Drawing.Point(20, 594)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(39, 14)
        Me.lblVer.TabIndex = 11
        Me.lblVer.Text = "Label2"
        '
        'Crumbs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblVer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.butCrumb4)
        Me.Controls.Add(Me.butCrumb3)
        Me.Controls.Add(Me.lblInfoTwo)
        Me.Controls.Add(Me.butCrumb2)
        Me.Controls.Add(Me.lblInfoOne)
        Me.Controls.Add(Me.butCrumb1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "Crumbs"
        Me.Size = New System.Drawing.Size(1002, 619)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butCrumb2 As System.Windows.Forms.Button
    Friend WithEvents butCrumb1 As System.Windows.Forms.Button
    Friend WithEvents lblInfoOne As System.Windows.Forms.Label
    Friend WithEvents lblInfoTwo As System.Windows.Forms.Label
    Friend WithEvents butCrumb3 As System.Windows.Forms.Button
    Friend WithEvents butCrumb4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblVer As System.Windows.Forms.Label

End Class
