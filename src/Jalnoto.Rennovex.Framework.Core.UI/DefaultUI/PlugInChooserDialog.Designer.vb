Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlugInChooserDialog
    Inherits BaseDialog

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlugInChooserDialog))
        Me.panelButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.viewPlugIns = New System.Windows.Forms.ListView()
        Me.groupDetails = New System.Windows.Forms.GroupBox()
        Me.txDescription = New System.Windows.Forms.TextBox()
        Me.tsGroupBy = New System.Windows.Forms.ToolStrip()
        Me.tsbAlphabetical = New System.Windows.Forms.ToolStripButton()
        Me.tsbByCompany = New System.Windows.Forms.ToolStripButton()
        Me.ilListView = New System.Windows.Forms.ImageList(Me.components)
        Me.panelButtonLayout.SuspendLayout()
        Me.groupDetails.SuspendLayout()
        Me.tsGroupBy.SuspendLayout()
        Me.SuspendLayout()
        '
        'panelButtonLayout
        '
        Me.panelButtonLayout.ColumnCount = 2
        Me.panelButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelButtonLayout.Controls.Add(Me.cmdOK, 0, 0)
        Me.panelButtonLayout.Controls.Add(Me.cmdCancel, 1, 0)
        Me.panelButtonLayout.Location = New System.Drawing.Point(106, 114)
        Me.panelButtonLayout.Name = "panelButtonLayout"
        Me.panelButtonLayout.RowCount = 1
        Me.panelButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.panelButtonLayout.Size = New System.Drawing.Size(159, 29)
        Me.panelButtonLayout.TabIndex = 1
        '
        'cmdOK
        '
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(3, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(73, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&Ok"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(82, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(74, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Annuler"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'viewPlugIns
        '
        Me.viewPlugIns.Location = New System.Drawing.Point(12, 1)
        Me.viewPlugIns.MultiSelect = False
        Me.viewPlugIns.Name = "viewPlugIns"
        Me.viewPlugIns.Size = New System.Drawing.Size(472, 112)
        Me.viewPlugIns.TabIndex = 0
        Me.viewPlugIns.UseCompatibleStateImageBehavior = False
        Me.viewPlugIns.View = System.Windows.Forms.View.Tile
        '
        'groupDetails
        '
        Me.groupDetails.Controls.Add(Me.txDescription)
        Me.groupDetails.Controls.Add(Me.tsGroupBy)
        Me.groupDetails.Location = New System.Drawing.Point(12, 151)
        Me.groupDetails.Name = "groupDetails"
        Me.groupDetails.Size = New System.Drawing.Size(472, 120)
        Me.groupDetails.TabIndex = 2
        Me.groupDetails.TabStop = False
        Me.groupDetails.Text = "Description"
        '
        'txDescription
        '
        Me.txDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txDescription.Location = New System.Drawing.Point(6, 44)
        Me.txDescription.Multiline = True
        Me.txDescription.Name = "txDescription"
        Me.txDescription.ReadOnly = True
        Me.txDescription.Size = New System.Drawing.Size(460, 70)
        Me.txDescription.TabIndex = 1
        '
        'tsGroupBy
        '
        Me.tsGroupBy.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.tsGroupBy.Dock = System.Windows.Forms.DockStyle.None
        Me.tsGroupBy.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tsGroupBy.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAlphabetical, Me.tsbByCompany})
        Me.tsGroupBy.Location = New System.Drawing.Point(6, 15)
        Me.tsGroupBy.Name = "tsGroupBy"
        Me.tsGroupBy.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsGroupBy.Size = New System.Drawing.Size(69, 36)
        Me.tsGroupBy.TabIndex = 0
        '
        'tsbAlphabetical
        '
        Me.tsbAlphabetical.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAlphabetical.Image = CType(resources.GetObject("tsbAlphabetical.Image"), System.Drawing.Image)
        Me.tsbAlphabetical.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAlphabetical.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAlphabetical.Name = "tsbAlphabetical"
        Me.tsbAlphabetical.Size = New System.Drawing.Size(33, 33)
        Me.tsbAlphabetical.Text = "Alphabetic order"
        '
        'tsbByCompany
        '
        Me.tsbByCompany.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbByCompany.Image = CType(resources.GetObject("tsbByCompany.Image"), System.Drawing.Image)
        Me.tsbByCompany.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbByCompany.Name = "tsbByCompany"
        Me.tsbByCompany.Size = New System.Drawing.Size(33, 33)
        Me.tsbByCompany.Text = "Group by company"
        '
        'ilListView
        '
        Me.ilListView.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilListView.ImageSize = New System.Drawing.Size(48, 48)
        Me.ilListView.TransparentColor = System.Drawing.Color.Transparent
        '
        'PlugInChooserDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(492, 274)
        Me.Controls.Add(Me.viewPlugIns)
        Me.Controls.Add(Me.groupDetails)
        Me.Controls.Add(Me.panelButtonLayout)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(284, 30)
        Me.Name = "PlugInChooserDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Choice of the plug-ins"
        Me.panelButtonLayout.ResumeLayout(False)
        Me.groupDetails.ResumeLayout(False)
        Me.groupDetails.PerformLayout()
        Me.tsGroupBy.ResumeLayout(False)
        Me.tsGroupBy.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents panelButtonLayout As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents viewPlugIns As System.Windows.Forms.ListView
    Private WithEvents groupDetails As System.Windows.Forms.GroupBox
    Private WithEvents tsGroupBy As System.Windows.Forms.ToolStrip
    Private WithEvents tsbAlphabetical As System.Windows.Forms.ToolStripButton
    Private WithEvents tsbByCompany As System.Windows.Forms.ToolStripButton
    Private WithEvents txDescription As System.Windows.Forms.TextBox
    Private WithEvents ilListView As System.Windows.Forms.ImageList
End Class
End Namespace
