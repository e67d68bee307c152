Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArchiveViewerDialog
    Inherits BaseForm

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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ArchiveViewerDialog))
        Me.ofdArchive = New System.Windows.Forms.OpenFileDialog
        Me.groupChooser = New System.Windows.Forms.GroupBox
        Me.txArchive = New System.Windows.Forms.TextBox
        Me.cmdChoose = New System.Windows.Forms.Button
        Me.splitMain = New System.Windows.Forms.SplitContainer
        Me.tvArchive = New System.Windows.Forms.TreeView
        Me.ilTree = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miShowAll = New System.Windows.Forms.ToolStripMenuItem
        Me.miHideAll = New System.Windows.Forms.ToolStripMenuItem
        Me.miSort = New System.Windows.Forms.ToolStripMenuItem
        Me.miRearrange = New System.Windows.Forms.ToolStripMenuItem
        Me.miSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tpProperties = New System.Windows.Forms.TabPage
        Me.propGrid = New System.Windows.Forms.PropertyGrid
        Me.tpData = New System.Windows.Forms.TabPage
        Me.tableLayout = New System.Windows.Forms.TableLayoutPanel
        Me.groupData = New System.Windows.Forms.GroupBox
        Me.gridData = New System.Windows.Forms.DataGridView
        Me.cbTable = New System.Windows.Forms.ComboBox
        Me.splitData = New System.Windows.Forms.SplitContainer
        Me.groupBrowser = New System.Windows.Forms.GroupBox
        Me.wbData = New System.Windows.Forms.WebBrowser
        Me.panelXSLT = New System.Windows.Forms.Panel
        Me.ckName = New System.Windows.Forms.CheckBox
        Me.rbOriginal = New System.Windows.Forms.RadioButton
        Me.rbXSLT = New System.Windows.Forms.RadioButton
        Me.ckFriendlyName = New System.Windows.Forms.CheckBox
        Me.ckRennovexId = New System.Windows.Forms.CheckBox
        Me.ckPattern = New System.Windows.Forms.CheckBox
        Me.ckDataType = New System.Windows.Forms.CheckBox
        Me.ckFlags = New System.Windows.Forms.CheckBox
        Me.tpReference = New System.Windows.Forms.TabPage
        Me.refViewer = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.ReferenceViewer
        Me.cmsReference = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.panelSearch = New System.Windows.Forms.Panel
        Me.txSearch = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox
        Me.cmdSearch = New System.Windows.Forms.Button
        Me.bgXSLT = New System.ComponentModel.BackgroundWorker
        Me.groupChooser.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.cmsMain.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tpProperties.SuspendLayout()
        Me.tpData.SuspendLayout()
        Me.tableLayout.SuspendLayout()
        Me.groupData.SuspendLayout()
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitData.Panel1.SuspendLayout()
        Me.splitData.Panel2.SuspendLayout()
        Me.splitData.SuspendLayout()
        Me.groupBrowser.SuspendLayout()
        Me.panelXSLT.SuspendLayout()
        Me.tpReference.SuspendLayout()
        Me.panelSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupChooser
        '
        Me.groupChooser.Controls.Add(Me.txArchive)
        Me.groupChooser.Controls.Add(Me.cmdChoose)
        resources.ApplyResources(Me.groupChooser, "groupChooser")
        Me.groupChooser.Name = "groupChooser"
        Me.groupChooser.TabStop = False
        '
        'txArchive
        '
        resources.ApplyResources(Me.txArchive, "txArchive")
        Me.txArchive.Name = "txArchive"
        Me.txArchive.ReadOnly = True
        '
        'cmdChoose
        '
        resources.ApplyResources(Me.cmdChoose, "cmdChoose")
        Me.cmdChoose.Name = "cmdChoose"
        Me.cmdChoose.UseVisualStyleBackColor = True
        '
        'splitMain
        '
        resources.ApplyResources(Me.splitMain, "splitMain")
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tvArchive)
        resources.ApplyResources(Me.splitMain.Panel1, "splitMain.Panel1")
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.tabMain)
        resources.ApplyResources(Me.splitMain.Panel2, "splitMain.Panel2")
        '
        'tvArchive
        '
        resources.ApplyResources(Me.tvArchive, "tvArchive")
        Me.tvArchive.ImageList = Me.ilTree
        Me.tvArchive.Name = "tvArchive"
        '
        'ilTree
        '
        Me.ilTree.Images.Add(Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Tabelle_16)
        Me.ilTree.Images.Add(Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.OrdnerZu_16)
        Me.ilTree.Images.Add(Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.DataFeld_16)
        Me.ilTree.TransparentColor = System.Drawing.Color.Transparent
        Me.ilTree.Images.SetKeyName(0, "table")
        Me.ilTree.Images.SetKeyName(1, "collection")
        Me.ilTree.Images.SetKeyName(2, "entry")
        '
        'cmsMain
        '
        Me.cmsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miShowAll, Me.miHideAll, Me.miSort, Me.miRearrange, Me.miSep1})
        Me.cmsMain.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.cmsMain, "cmsMain")
        '
        'miShowAll
        '
        Me.miShowAll.Name = "miShowAll"
        resources.ApplyResources(Me.miShowAll, "miShowAll")
        '
        'miHideAll
        '
        Me.miHideAll.Name = "miHideAll"
        resources.ApplyResources(Me.miHideAll, "miHideAll")
        '
        'miSort
        '
        Me.miSort.Checked = True
        Me.miSort.CheckState = System.Windows.Forms.CheckState.Checked
        Me.miSort.Name = "miSort"
        resources.ApplyResources(Me.miSort, "miSort")
        '
        'miRearrange
        '
        resources.ApplyResources(Me.miRearrange, "miRearrange")
        Me.miRearrange.Name = "miRearrange"
        '
        'miSep1
        '
        Me.miSep1.Name = "miSep1"
        resources.ApplyResources(Me.miSep1, "miSep1")
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tpProperties)
        Me.tabMain.Controls.Add(Me.tpData)
        Me.tabMain.Controls.Add(Me.tpReference)
        resources.ApplyResources(Me.tabMain, "tabMain")
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        '
        'tpProperties
        '
        Me.tpProperties.Controls.Add(Me.propGrid)
        resources.ApplyResources(Me.tpProperties, "tpProperties")
        Me.tpProperties.Name = "tpProperties"
        Me.tpProperties.UseVisualStyleBackColor = True
        '
        'propGrid
        '
        resources.ApplyResources(Me.propGrid, "propGrid")
        Me.propGrid.Name = "propGrid"
        '
        'tpData
        '
        Me.tpData.Controls.Add(Me.tableLayout)
        resources.ApplyResources(Me.tpData, "tpData")
        Me.tpData.Name = "tpData"
        Me.tpData.UseVisualStyleBackColor = True
        '
        'tableLayout
        '
        resources.ApplyResources(Me.tableLayout, "tableLayout")
        Me.tableLayout.Controls.Add(Me.groupData, 0, 1)
        Me.tableLayout.Controls.Add(Me.cbTable, 0, 0)
        Me.tableLayout.Controls.Add(Me.splitData, 0, 2)
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tableLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tvArchive.ContextMenuStrip = Me.cmsMain
        Me.tvArchive.HideSelection = False
        Me.tableLayout.Name = "tableLayout"
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.gridData)
        resources.ApplyResources(Me.groupData, "groupData")
        Me.groupData.Name = "groupData"
        Me.groupData.TabStop = False
        '
        'gridData
        '
        Me.gridData.AllowUserToAddRows = False
        Me.gridData.AllowUserToDeleteRows = False
        Me.gridData.AllowUserToOrderColumns = True
        Me.gridData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.gridData, "gridData")
        Me.gridData.Name = "gridData"
        Me.gridData.ReadOnly = True
        Me.gridData.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders
        '
        'cbTable
        '
        resources.ApplyResources(Me.cbTable, "cbTable")
        Me.cbTable.FormattingEnabled = True
        Me.cbTable.Name = "cbTable"
        '
        'splitData
        '
        resources.ApplyResources(Me.splitData, "splitData")
        Me.splitData.Name = "splitData"
        '
        'splitData.Panel1
        '
        Me.splitData.Panel1.Controls.Add(Me.groupBrowser)
        '
        'splitData.Panel2
        '
        Me.splitData.Panel2.Controls.Add(Me.panelXSLT)
        resources.ApplyResources(Me.splitData.Panel1, "splitData.Panel1")
        resources.ApplyResources(Me.splitData.Panel2, "splitData.Panel2")
        '
        'groupBrowser
        '
        Me.groupBrowser.Controls.Add(Me.wbData)
        resources.ApplyResources(Me.groupBrowser, "groupBrowser")
        Me.groupBrowser.Name = "groupBrowser"
        Me.groupBrowser.TabStop = False
        '
        'wbData
        '
        resources.ApplyResources(Me.wbData, "wbData")
        Me.wbData.IsWebBrowserContextMenuEnabled = False
        Me.wbData.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbData.Name = "wbData"
        '
        'panelXSLT
        '
        Me.panelXSLT.Controls.Add(Me.ckName)
        Me.panelXSLT.Controls.Add(Me.rbOriginal)
        Me.panelXSLT.Controls.Add(Me.rbXSLT)
        Me.panelXSLT.Controls.Add(Me.ckFriendlyName)
        Me.panelXSLT.Controls.Add(Me.ckRennovexId)
        Me.panelXSLT.Controls.Add(Me.ckPattern)
        Me.panelXSLT.Controls.Add(Me.ckDataType)
        Me.panelXSLT.Controls.Add(Me.ckFlags)
        resources.ApplyResources(Me.panelXSLT, "panelXSLT")
        Me.panelXSLT.Name = "panelXSLT"
        '
        'ckName
        '
        resources.ApplyResources(Me.ckName, "ckName")
        Me.ckName.Checked = True
        Me.ckName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckName.Name = "ckName"
        Me.ckName.UseVisualStyleBackColor = True
        '
        'rbOriginal
        '
        resources.ApplyResources(Me.rbOriginal, "rbOriginal")
        Me.rbOriginal.Name = "rbOriginal"
        Me.rbOriginal.UseVisualStyleBackColor = True
        '
        'rbXSLT
        '
        resources.ApplyResources(Me.rbXSLT, "rbXSLT")
        Me.rbXSLT.Checked = True
        Me.rbXSLT.Name = "rbXSLT"
        Me.rbXSLT.TabStop = True
        Me.rbXSLT.UseVisualStyleBackColor = True
        '
        'ckFriendlyName
        '
        resources.ApplyResources(Me.ckFriendlyName, "ckFriendlyName")
        Me.ckFriendlyName.Checked = True
        Me.ckFriendlyName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckFriendlyName.Name = "ckFriendlyName"
        Me.ckFriendlyName.UseVisualStyleBackColor = True
        '
        'ckRennovexId
        '
        resources.ApplyResources(Me.ckRennovexId, "ckRennovexId")
        Me.ckRennovexId.Checked = True
        Me.ckRennovexId.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckRennovexId.Name = "ckRennovexId"
        Me.ckRennovexId.UseVisualStyleBackColor = True
        '
        'ckPattern
        '
        resources.ApplyResources(Me.ckPattern, "ckPattern")
        Me.ckPattern.Checked = True
        Me.ckPattern.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckPattern.Name = "ckPattern"
        Me.ckPattern.UseVisualStyleBackColor = True
        '
        'ckDataType
        '
        resources.ApplyResources(Me.ckDataType, "ckDataType")
        Me.ckDataType.Checked = True
        Me.ckDataType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckDataType.Name = "ckDataType"
        Me.ckDataType.UseVisualStyleBackColor = True
        '
        'ckFlags
        '
        resources.ApplyResources(Me.ckFlags, "ckFlags")
        Me.ckFlags.Checked = True
        Me.ckFlags.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckFlags.Name = "ckFlags"
        Me.ckFlags.UseVisualStyleBackColor = True
        '
        'tpReference
        '
        Me.tpReference.Controls.Add(Me.refViewer)
        resources.ApplyResources(Me.tpReference, "tpReference")
        Me.tpReference.Name = "tpReference"
        Me.tpReference.UseVisualStyleBackColor = True
        '
        'refViewer
        '
        resources.ApplyResources(Me.refViewer, "refViewer")
        Me.refViewer.ContextMenuStrip = Me.cmsReference
        Me.refViewer.FullRowSelect = True
        Me.refViewer.Name = "refViewer"
        Me.refViewer.ShowLines = False
        '
        'cmsReference
        '
        resources.ApplyResources(Me.cmsReference, "cmsReference")
        Me.cmsReference.Name = "cmsReference"
        '
        'panelSearch
        '
        Me.panelSearch.Controls.Add(Me.txSearch)
        Me.panelSearch.Controls.Add(Me.cmdSearch)
        resources.ApplyResources(Me.panelSearch, "panelSearch")
        Me.panelSearch.Name = "panelSearch"
        '
        'txSearch
        '
        Me.txSearch.ButtonBounds = New System.Drawing.Rectangle(148, 0, 0, 0)
        resources.ApplyResources(Me.txSearch, "txSearch")
        Me.txSearch.Name = "txSearch"
        '
        'cmdSearch
        '
        resources.ApplyResources(Me.cmdSearch, "cmdSearch")
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'ArchiveViewerDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.groupChooser)
        Me.Controls.Add(Me.panelSearch)
        Me.Name = "ArchiveViewerDialog"
        Me.groupChooser.ResumeLayout(False)
        Me.groupChooser.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.cmsMain.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tpProperties.ResumeLayout(False)
        Me.tpData.ResumeLayout(False)
        Me.tableLayout.ResumeLayout(False)
        Me.groupData.ResumeLayout(False)
        CType(Me.gridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitData.Panel1.ResumeLayout(False)
        Me.splitData.Panel2.ResumeLayout(False)
        CType(Me.splitData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitData.ResumeLayout(False)
        Me.groupBrowser.ResumeLayout(False)
        Me.panelXSLT.ResumeLayout(False)
        Me.panelXSLT.PerformLayout()
        Me.tpReference.ResumeLayout(False)
        Me.panelSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ofdArchive As System.Windows.Forms.OpenFileDialog
    Private WithEvents groupChooser As System.Windows.Forms.GroupBox
    Private WithEvents splitMain As System.Windows.Forms.SplitContainer
    Private WithEvents tvArchive As System.Windows.Forms.TreeView
    Private WithEvents propGrid As System.Windows.Forms.PropertyGrid
    Private WithEvents panelContent As System.Windows.Forms.Panel
    Private WithEvents cmdChoose As System.Windows.Forms.Button
    Private WithEvents txArchive As System.Windows.Forms.TextBox
    Private WithEvents ilTree As System.Windows.Forms.ImageList
    Private WithEvents cmsMain As System.Windows.Forms.ContextMenuStrip
    Private WithEvents miShowAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miHideAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tabMain As System.Windows.Forms.TabControl
    Private WithEvents tpProperties As System.Windows.Forms.TabPage
    Private WithEvents tpData As System.Windows.Forms.TabPage
    Private WithEvents cbTable As System.Windows.Forms.ComboBox
    Private WithEvents dsData As System.Data.DataSet
    Private WithEvents tableLayout As System.Windows.Forms.TableLayoutPanel
    Private WithEvents wbData As System.Windows.Forms.WebBrowser
    Private WithEvents miSep1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents miSort As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents splitData As System.Windows.Forms.SplitContainer
    Private WithEvents groupData As System.Windows.Forms.GroupBox
    Private WithEvents groupBrowser As System.Windows.Forms.GroupBox
    Private WithEvents tpReference As System.Windows.Forms.TabPage
    Private WithEvents refViewer As ReferenceViewer
    Private WithEvents cmsReference As System.Windows.Forms.ContextMenuStrip
    Private WithEvents miRearrange As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents panelSearch As System.Windows.Forms.Panel
    Private WithEvents cmdSearch As System.Windows.Forms.Button
    Private WithEvents txSearch As WatermarkTextBox
    Private WithEvents panelXSLT As System.Windows.Forms.Panel
    Private WithEvents ckName As System.Windows.Forms.CheckBox
    Private WithEvents rbOriginal As System.Windows.Forms.RadioButton
    Private WithEvents rbXSLT As System.Windows.Forms.RadioButton
    Private WithEvents ckFriendlyName As System.Windows.Forms.CheckBox
    Private WithEvents ckRennovexId As System.Windows.Forms.CheckBox
    Private WithEvents ckPattern As System.Windows.Forms.CheckBox
    Private WithEvents ckDataType As System.Windows.Forms.CheckBox
    Private WithEvents ckFlags As System.Windows.Forms.CheckBox
    Private WithEvents bgXSLT As System.ComponentModel.BackgroundWorker
    Private WithEvents gridData As System.Windows.Forms.DataGridView
End Class
End Namespace
