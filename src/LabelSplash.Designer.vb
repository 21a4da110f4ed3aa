<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelSplash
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
        Me.components = New System.ComponentModel.Container()
        Me.menTools = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ChangePasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportTQ7DesignsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshLabelCacheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RevealStoragePathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReconvertDesignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetToFactorySettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.panCatalog = New System.Windows.Forms.Panel()
        Me.panLabels = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.menTools.SuspendLayout()
        Me.panCatalog.SuspendLayout()
        Me.SuspendLayout()
        '
        'menTools
        '
        Me.menTools.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ChangePasswordToolStripMenuItem, Me.ImportTQ7DesignsToolStripMenuItem, Me.RefreshLabelCacheToolStripMenuItem, Me.RevealStoragePathToolStripMenuItem, Me.ReconvertDesignToolStripMenuItem, Me.ResetToFactorySettingsToolStripMenuItem})
        Me.menTools.Name = "menTools"
        Me.menTools.Size = New System.Drawing.Size(204, 136)
        '
        'ChangePasswordToolStripMenuItem
        '
        Me.ChangePasswordToolStripMenuItem.Name = "ChangePasswordToolStripMenuItem"
        Me.ChangePasswordToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.ChangePasswordToolStripMenuItem.Text = "Change Password"
        '
        'ImportTQ7DesignsToolStripMenuItem
        '
        Me.ImportTQ7DesignsToolStripMenuItem.Name = "ImportTQ7DesignsToolStripMenuItem"
        Me.ImportTQ7DesignsToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.ImportTQ7DesignsToolStripMenuItem.Text = "Import TQ 7 Designs"
        '
        'RefreshLabelCacheToolStripMenuItem
        '
        Me.RefreshLabelCacheToolStripMenuItem.Name = "RefreshLabelCacheToolStripMenuItem"
        Me.RefreshLabelCacheToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.RefreshLabelCacheToolStripMenuItem.Text = "Refresh Label Cache"
        '
        'RevealStoragePathToolStripMenuItem
        '
        Me.RevealStoragePathToolStripMenuItem.Name = "RevealStoragePathToolStripMenuItem"
        Me.RevealStoragePathToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.RevealStoragePathToolStripMenuItem.Text = "Reveal Storage Path"
        '
        'ReconvertDesignToolStripMenuItem
        '
        Me.ReconvertDesignToolStripMenuItem.Name = "ReconvertDesignToolStripMenuItem"
        Me.ReconvertDesignToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.ReconvertDesignToolStripMenuItem.Text = "Reconvert Design"
        '
        'ResetToFactorySettingsToolStripMenuItem
        '
        Me.ResetToFactorySettingsToolStripMenuItem.Name = "ResetToFactorySettingsToolStripMenuItem"
        Me.ResetToFactorySettingsToolStripMenuItem.Size = New System.Drawing.Size(203, 22)
        Me.ResetToFactorySettingsToolStripMenuItem.Text = "Reset to Factory Settings"
        '
        'panCatalog
        '
        Me.panCatalog.BackColor = System.Drawing.Color.Transparent
        Me.panCatalog.Controls.Add(Me.ProgressBar1)
        Me.panCatalog.Dock = System.Windows.Forms.DockStyle.Left
        Me.panCatalog.Location = New System.Drawing.Point(0, 0)
        Me.panCatalog.Name = "panCatalog"
        Me.panCatalog.Size = New System.Drawing.Size(162, 560)
        Me.panCatalog.TabIndex = 1
        '
        'panLabels
        '
        Me.panLabels.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panLabels.AutoScroll = True
        Me.panLabels.BackColor = System.Drawing.Color.Transparent
        Me.panLabels.Location = New System.Drawing.Point(162, 0)
        Me.panLabels.Name = "panLabels"
        Me.panLabels.Size = New System.Drawing.Size(778, 560)
        Me.panLabels.TabIndex = 2
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 510)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(138, 26)
        Me.ProgressBar1.TabIndex = 0
        '
        'LabelSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.DarkGray
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Controls.Add(Me.panCatalog)
        Me.Controls.Add(Me.panLabels)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "LabelSplash"
        Me.Size = New System.Drawing.Size(940, 560)
        Me.menTools.ResumeLayout(False)
        Me.panCatalog.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents menTools As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ChangePasswordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportTQ7DesignsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshLabelCacheToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RevealStoragePathToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panCatalog As System.Windows.Forms.Panel
    Friend WithEvents panLabels As System.Windows.Forms.Panel
    Friend WithEvents ReconvertDesignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetToFactorySettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
End Class
