Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObjectViewerDialog
    Inherits BaseForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjectViewerDialog))
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.tvObject = New System.Windows.Forms.TreeView()
        Me.ilTree = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHideAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.tpProperties = New System.Windows.Forms.TabPage()
        Me.propGrid = New System.Windows.Forms.PropertyGrid()
        Me.tpValue = New System.Windows.Forms.TabPage()
        Me.panelSearch = New System.Windows.Forms.Panel()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.txSearch = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox()
        Me.txValue = New System.Windows.Forms.TextBox()
        Me.panelContent = New System.Windows.Forms.Panel()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.cmsMain.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tpProperties.SuspendLayout()
        Me.tpValue.SuspendLayout()
        Me.panelSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMain
        '
        resources.ApplyResources(Me.splitMain, "splitMain")
        Me.splitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.tvObject)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.tabMain)
        Me.splitMain.Panel2.Controls.Add(Me.panelSearch)
        '
        'tvObject
        '
        resources.ApplyResources(Me.tvObject, "tvObject")
        Me.tvObject.HideSelection = False
        Me.tvObject.ImageList = Me.ilTree
        Me.tvObject.LabelEdit = True
        Me.tvObject.Name = "tvObject"
        '
        'ilTree
        '
        resources.ApplyResources(Me.ilTree, "ilTree")
        '
        'cmsMain
        '
        Me.cmsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miShowAll, Me.miHideAll})
        resources.ApplyResources(Me.cmsMain, "cmsMain")
        '
        'miShowAll
        '
        Me.miShowAll.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.common_icons.expand
        Me.miShowAll.Name = "miShowAll"
        resources.ApplyResources(Me.miShowAll, "miShowAll")
        '
        'miHideAll
        '
        Me.miHideAll.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.common_icons.collapse
        Me.miHideAll.Name = "miHideAll"
        resources.ApplyResources(Me.miHideAll, "miHideAll")
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.tpProperties)
        Me.tabMain.Controls.Add(Me.tpValue)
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
        Me.propGrid.CommandsVisibleIfAvailable = False
        resources.ApplyResources(Me.propGrid, "propGrid")
        Me.propGrid.Name = "propGrid"
        '
        'tpValue
        '
        Me.tpValue.Controls.Add(Me.txValue)
        resources.ApplyResources(Me.tpValue, "tpValue")
        Me.tpValue.Name = "tpValue"
        Me.tpValue.UseVisualStyleBackColor = True
        '
        'panelSearch
        '
        Me.panelSearch.Controls.Add(Me.cmdSearch)
        Me.panelSearch.Controls.Add(Me.txSearch)
        resources.ApplyResources(Me.panelSearch, "panelSearch")
        Me.panelSearch.Name = "panelSearch"
        '
        'cmdSearch
        '
        resources.ApplyResources(Me.cmdSearch, "cmdSearch")
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'txSearch
        '
        resources.ApplyResources(Me.txSearch, "txSearch")
        Me.txSearch.Name = "txSearch"
        Me.txSearch.WatermarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(101, Byte), Integer))
        Me.txSearch.WatermarkText = "Search element"
        '
        'txValue
        '
        resources.ApplyResources(Me.txValue, "txValue")
        Me.txValue.Name = "txValue"
        '
        'panelContent
        '
        resources.ApplyResources(Me.panelContent, "panelContent")
        Me.panelContent.Name = "panelContent"
        '
        'ObjectViewerDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.panelContent)
        Me.MinimizeBox = False
        Me.Name = "ObjectViewerDialog"
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.cmsMain.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tpProperties.ResumeLayout(False)
        Me.tpValue.ResumeLayout(False)
        Me.tpValue.PerformLayout()
        Me.panelSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents splitMain As Global.System.Windows.Forms.SplitContainer
    Private WithEvents tvObject As Global.System.Windows.Forms.TreeView
    Private WithEvents propGrid As Global.System.Windows.Forms.PropertyGrid
    Private WithEvents panelContent As System.Windows.Forms.Panel
    Private WithEvents ilTree As System.Windows.Forms.ImageList
    Private WithEvents cmsMain As System.Windows.Forms.ContextMenuStrip
    Private WithEvents miShowAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miHideAll As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tabMain As System.Windows.Forms.TabControl
    Private WithEvents tpProperties As System.Windows.Forms.TabPage
    Private WithEvents panelSearch As System.Windows.Forms.Panel
    Private WithEvents cmdSearch As System.Windows.Forms.Button
    Private WithEvents txSearch As Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox
    Private WithEvents tpValue As System.Windows.Forms.TabPage
    Private WithEvents txValue As System.Windows.Forms.TextBox
End Class
End Namespace
