Namespace RennovexId
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileFilterEditor
    Inherits Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.BaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProfileFilterEditor))
        Me.lbMessage = New System.Windows.Forms.Label()
        Me.txFilter = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.bgLoad = New System.ComponentModel.BackgroundWorker()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmGrid = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCheckAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.miUncheckAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miShowCheckedOnly = New System.Windows.Forms.ToolStripMenuItem()
        Me.miUseRelations = New System.Windows.Forms.ToolStripMenuItem()
        Me.gridData = New System.Windows.Forms.DataGridView()
        Me.cmGrid.SuspendLayout()
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbMessage
        '
        Me.lbMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbMessage.AutoSize = True
        Me.lbMessage.Location = New System.Drawing.Point(13, 13)
        Me.lbMessage.Name = "lbMessage"
        Me.lbMessage.Size = New System.Drawing.Size(404, 13)
        Me.lbMessage.TabIndex = 10
        Me.lbMessage.Text = "Deaktivieren Sie Tabellen, die nicht zur Zusammenstellung des Profils gehören."
        '
        'txFilter
        '
        Me.txFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txFilter.Location = New System.Drawing.Point(13, 42)
        Me.txFilter.Name = "txFilter"
        Me.txFilter.Size = New System.Drawing.Size(338, 20)
        Me.txFilter.TabIndex = 11
        Me.txFilter.WatermarkText = "Tabelle durchsuchen ..."
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(13, 361)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(90, 23)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(109, 361)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(90, 23)
        Me.cmdCancel.TabIndex = 13
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'bgLoad
        '
        Me.bgLoad.WorkerReportsProgress = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Image = Global.Jalnoto.Rennovex.Framework.PlugIn.My.Resources.Resources.search16
        Me.cmdSearch.Location = New System.Drawing.Point(357, 40)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(40, 23)
        Me.cmdSearch.TabIndex = 16
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'cmGrid
        '
        Me.cmGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCheckAll, Me.miUncheckAll, Me.miSep1, Me.miShowCheckedOnly, Me.miUseRelations})
        Me.cmGrid.Name = "cmUsePKOnly"
        Me.cmGrid.Size = New System.Drawing.Size(262, 120)
        '
        'miCheckAll
        '
        Me.miCheckAll.Image = Global.Jalnoto.Rennovex.Framework.PlugIn.My.Resources.Resources.check
        Me.miCheckAll.Name = "miCheckAll"
        Me.miCheckAll.Size = New System.Drawing.Size(261, 22)
        Me.miCheckAll.Text = "Alle auswählen"
        '
        'miUncheckAll
        '
        Me.miUncheckAll.Image = Global.Jalnoto.Rennovex.Framework.PlugIn.My.Resources.Resources.uncheck
        Me.miUncheckAll.Name = "miUncheckAll"
        Me.miUncheckAll.Size = New System.Drawing.Size(261, 22)
        Me.miUncheckAll.Text = "Alle Auswahlen aufheben"
        '
        'miSep1
        '
        Me.miSep1.Name = "miSep1"
        Me.miSep1.Size = New System.Drawing.Size(258, 6)
        '
        'miShowCheckedOnly
        '
        Me.miShowCheckedOnly.Name = "miShowCheckedOnly"
        Me.miShowCheckedOnly.Size = New System.Drawing.Size(261, 22)
        Me.miShowCheckedOnly.Text = "Nur aktivierte Anzeigen"
        '
        'miUseRelations
        '
        Me.miUseRelations.Name = "miUseRelations"
        Me.miUseRelations.Size = New System.Drawing.Size(261, 22)
        Me.miUseRelations.Text = "Tabellen anhand Beziehungen hinzufügen"
        '
        'gridData
        '
        Me.gridData.AllowUserToAddRows = False
        Me.gridData.AllowUserToDeleteRows = False
        Me.gridData.AllowUserToResizeColumns = False
        Me.gridData.AllowUserToResizeRows = False
        Me.gridData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridData.ContextMenuStrip = Me.cmGrid
        Me.gridData.Location = New System.Drawing.Point(13, 69)
        Me.gridData.Name = "gridData"
        Me.gridData.RowHeadersVisible = False
        Me.gridData.ShowEditingIcon = False
        Me.gridData.Size = New System.Drawing.Size(384, 286)
        Me.gridData.TabIndex = 17
        '
        'ProfileFilterEditor
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(409, 396)
        Me.Controls.Add(Me.gridData)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.lbMessage)
        Me.Controls.Add(Me.txFilter)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "ProfileFilterEditor"
        Me.Text = "ProfileFilterEditor"
        Me.cmGrid.ResumeLayout(False)
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lbMessage As System.Windows.Forms.Label
    Private WithEvents txFilter As Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents bgLoad As System.ComponentModel.BackgroundWorker
    Private WithEvents cmdSearch As System.Windows.Forms.Button
    Private WithEvents cmGrid As System.Windows.Forms.ContextMenuStrip
    Private WithEvents miCheckAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miUncheckAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miSep1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents miShowCheckedOnly As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miUseRelations As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents gridData As System.Windows.Forms.DataGridView
End Class
End Namespace
