<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ColorItem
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
        Me.nupRed = New System.Windows.Forms.NumericUpDown()
        Me.nupGreen = New System.Windows.Forms.NumericUpDown()
        Me.nupBlue = New System.Windows.Forms.NumericUpDown()
        Me.nupStripes = New System.Windows.Forms.NumericUpDown()
        Me.panColor = New System.Windows.Forms.Panel()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.lblMatchKey = New System.Windows.Forms.Label()
        Me.txtHex = New System.Windows.Forms.TextBox()
        CType(Me.nupRed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupGreen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupBlue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nupStripes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nupRed
        '
        Me.nupRed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupRed.Location = New System.Drawing.Point(79, 0)
        Me.nupRed.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nupRed.Name = "nupRed"
        Me.nupRed.Size = New System.Drawing.Size(44, 21)
        Me.nupRed.TabIndex = 1
        '
        'nupGreen
        '
        Me.nupGreen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupGreen.Location = New System.Drawing.Point(139, 0)
        Me.nupGreen.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nupGreen.Name = "nupGreen"
        Me.nupGreen.Size = New System.Drawing.Size(44, 21)
        Me.nupGreen.TabIndex = 2
        '
        'nupBlue
        '
        Me.nupBlue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupBlue.Location = New System.Drawing.Point(199, 0)
        Me.nupBlue.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nupBlue.Name = "nupBlue"
        Me.nupBlue.Size = New System.Drawing.Size(44, 21)
        Me.nupBlue.TabIndex = 3
        '
        'nupStripes
        '
        Me.nupStripes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.nupStripes.Location = New System.Drawing.Point(342, 0)
        Me.nupStripes.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nupStripes.Name = "nupStripes"
        Me.nupStripes.Size = New System.Drawing.Size(44, 21)
        Me.nupStripes.TabIndex = 5
        Me.nupStripes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'panColor
        '
        Me.panColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.panColor.Location = New System.Drawing.Point(391, 0)
        Me.panColor.Name = "panColor"
        Me.panColor.Size = New System.Drawing.Size(122, 22)
        Me.panColor.TabIndex = 6
        '
        'lblMatchKey
        '
        Me.lblMatchKey.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMatchKey.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMatchKey.Location = New System.Drawing.Point(3, 2)
        Me.lblMatchKey.Name = "lblMatchKey"
        Me.lblMatchKey.Size = New System.Drawing.Size(70, 16)
        Me.lblMatchKey.TabIndex = 9
        Me.lblMatchKey.Text = "Label1"
        '
        'txtHex
        '
        Me.txtHex.Location = New System.Drawing.Point(259, -1)
        Me.txtHex.MaxLength = 6
        Me.txtHex.Name = "txtHex"
        Me.txtHex.Size = New System.Drawing.Size(66, 21)
        Me.txtHex.TabIndex = 4
        '
        'ColorItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.txtHex)
        Me.Controls.Add(Me.lblMatchKey)
        Me.Controls.Add(Me.panColor)
        Me.Controls.Add(Me.nupStripes)
        Me.Controls.Add(Me.nupBlue)
        Me.Controls.Add(Me.nupGreen)
        Me.Controls.Add(Me.nupRed)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "ColorItem"
        Me.Size = New System.Drawing.Size(516, 28)
        CType(Me.nupRed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupGreen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupBlue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nupStripes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nupRed As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupGreen As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupBlue As System.Windows.Forms.NumericUpDown
    Friend WithEvents nupStripes As System.Windows.Forms.NumericUpDown
    Friend WithEvents panColor As System.Windows.Forms.Panel
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents lblMatchKey As System.Windows.Forms.Label
    Friend WithEvents txtHex As System.Windows.Forms.TextBox

End Class
