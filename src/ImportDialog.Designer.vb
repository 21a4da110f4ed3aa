<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportDialog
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.butFile = New System.Windows.Forms.Button()
        Me.radLocalCache = New System.Windows.Forms.RadioButton()
        Me.radFile = New System.Windows.Forms.RadioButton()
        Me.radServer = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(362, 127)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 31)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(78, 25)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Cancel_Button.Location = New System.Drawing.Point(88, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(78, 25)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Cancel"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "*.xlsx"
        Me.OpenFileDialog1.Filter = "Excel 2007|*.xlsx|Excel|*.xls|Text CSV|*.txt"
        '
        'txtFile
        '
        Me.txtFile.Enabled = False
        Me.txtFile.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFile.Location = New System.Drawing.Point(49, 87)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(442, 21)
        Me.txtFile.TabIndex = 4
        '
        'butFile
        '
        Me.butFile.Enabled = False
        Me.butFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.butFile.Location = New System.Drawing.Point(497, 87)
        Me.butFile.Name = "butFile"
        Me.butFile.Size = New System.Drawing.Size(32, 22)
        Me.butFile.TabIndex = 5
        Me.butFile.Text = "..."
        Me.butFile.UseVisualStyleBackColor = True
        '
        'radLocalCache
        '
        Me.radLocalCache.AutoSize = True
        Me.radLocalCache.Location = New System.Drawing.Point(31, 12)
        Me.radLocalCache.Name = "radLocalCache"
        Me.radLocalCache.Size = New System.Drawing.Size(346, 19)
        Me.radLocalCache.TabIndex = 0
        Me.radLocalCache.Text = "Let MELTELIO store your data as XML on this local computer"
        Me.radLocalCache.UseVisualStyleBackColor = True
        '
        'radFile
        '
        Me.radFile.AutoSize = True
        Me.radFile.Location = New System.Drawing.Point(31, 62)
        Me.radFile.Name = "radFile"
        Me.radFile.Size = New System.Drawing.Size(385, 19)
        Me.radFile.TabIndex = 2
        Me.radFile.Text = "Have MELTELIO use your own datasource like Excel or Text CSV file"
        Me.radFile.UseVisualStyleBackColor = True
        '
        'radServer
        '
        Me.radServer.AutoSize = True
        Me.radServer.Enabled = False
        Me.radServer.Location = New System.Drawing.Point(31, 37)
        Me.radServer.Name = "radServer"
        Me.radServer.Size = New System.Drawing.Size(423, 19)
        Me.radServer.TabIndex = 1
        Me.radServer.Text = "Store your data on our servers so it's available anywhere when you log in."
        Me.radServer.UseVisualStyleBackColor = True
        '
        'ImportDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(546, 171)
        Me.Controls.Add(Me.radServer)
        Me.Controls.Add(Me.radFile)
        Me.Controls.Add(Me.radLocalCache)
        Me.Controls.Add(Me.butFile)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup Data Source"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents butFile As System.Windows.Forms.Button
    Friend WithEvents radLocalCache As System.Windows.Forms.RadioButton
    Friend WithEvents radFile As System.Windows.Forms.RadioButton
    Friend WithEvents radServer As System.Windows.Forms.RadioButton

End Class
