Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileConfigurationDialog
    Inherits BaseForm

    'System.Windows.Forms.Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProfileConfigurationDialog))
        Me.groupProfiles = New System.Windows.Forms.GroupBox()
        Me.listProfiles = New System.Windows.Forms.ListBox()
        Me.txSearch = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.WatermarkTextBox()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.groupEdit = New System.Windows.Forms.GroupBox()
        Me.tabEdit = New System.Windows.Forms.TabControl()
        Me.tpGeneral = New System.Windows.Forms.TabPage()
        Me.txDescription = New System.Windows.Forms.TextBox()
        Me.txName = New System.Windows.Forms.TextBox()
        Me.lbDescription = New System.Windows.Forms.Label()
        Me.lbName = New System.Windows.Forms.Label()
        Me.tpTransformation = New System.Windows.Forms.TabPage()
        Me.cmdStartFilterDesigner = New System.Windows.Forms.Button()
        Me.cmdChooseFilter = New System.Windows.Forms.Button()
        Me.lbFilterPlugIn = New System.Windows.Forms.Label()
        Me.lbFilter = New System.Windows.Forms.Label()
        Me.tpCommunication = New System.Windows.Forms.TabPage()
        Me.cmdChooseExport = New System.Windows.Forms.Button()
        Me.cmdChooseImport = New System.Windows.Forms.Button()
        Me.lbExport = New System.Windows.Forms.Label()
        Me.lbImport = New System.Windows.Forms.Label()
        Me.tpParameter = New System.Windows.Forms.TabPage()
        Me.splitParameter = New System.Windows.Forms.SplitContainer()
        Me.groupParameter = New System.Windows.Forms.GroupBox()
        Me.listParameter = New System.Windows.Forms.ListBox()
        Me.groupParamDetails = New System.Windows.Forms.GroupBox()
        Me.ckParamDefault = New System.Windows.Forms.CheckBox()
        Me.txParamDescription = New System.Windows.Forms.TextBox()
        Me.txParamValue = New System.Windows.Forms.TextBox()
        Me.lbParamValue = New System.Windows.Forms.Label()
        Me.tpAdvanced = New System.Windows.Forms.TabPage()
        Me.cmdStartDesigner = New System.Windows.Forms.Button()
        Me.lbImportPlugIn = New System.Windows.Forms.Label()
        Me.lbExportPlugIn = New System.Windows.Forms.Label()
        Me.cmdShowDatastructure = New System.Windows.Forms.Button()
        Me.tpDebug = New System.Windows.Forms.TabPage()
        Me.groupData = New System.Windows.Forms.GroupBox()
        Me.wbData = New System.Windows.Forms.WebBrowser()
        Me.wbView = New System.Windows.Forms.WebBrowser()
        Me.msMain = New System.Windows.Forms.MenuStrip()
        Me.mFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miNewProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCloneProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.miDeleteProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tssFile1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.miRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.tssEdit1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.miHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tssHelp1 = New System.Windows.Forms.ToolStripSeparator()
        Me.miAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbNewProfile = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbCloneProfile = New System.Windows.Forms.ToolStripButton()
        Me.listTransform = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.PlugInListControl()
        Me.listCommunication = New Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.PlugInListControl()
        Me.miShowDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.mHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSwitchFocus = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmsProfiles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiNewProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCloneProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiDeleteProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.groupProfiles.SuspendLayout
        CType(Me.splitMain,System.ComponentModel.ISupportInitialize).BeginInit
        Me.splitMain.Panel1.SuspendLayout
        Me.splitMain.Panel2.SuspendLayout
        Me.splitMain.SuspendLayout
        Me.groupEdit.SuspendLayout
        Me.tabEdit.SuspendLayout
        Me.tpGeneral.SuspendLayout
        Me.tpTransformation.SuspendLayout
        Me.tpCommunication.SuspendLayout
        Me.tpParameter.SuspendLayout
        CType(Me.splitParameter,System.ComponentModel.ISupportInitialize).BeginInit
        Me.splitParameter.Panel1.SuspendLayout
        Me.splitParameter.Panel2.SuspendLayout
        Me.splitParameter.SuspendLayout
        Me.groupParameter.SuspendLayout
        Me.groupParamDetails.SuspendLayout
        Me.tpAdvanced.SuspendLayout
        Me.tpDebug.SuspendLayout
        Me.groupData.SuspendLayout
        Me.msMain.SuspendLayout
        Me.tsMain.SuspendLayout
        Me.cmsProfiles.SuspendLayout
        Me.SuspendLayout
        '
        'groupProfiles
        '
        Me.groupProfiles.Controls.Add(Me.cmdSearch)
        Me.groupProfiles.Controls.Add(Me.listProfiles)
        Me.groupProfiles.Controls.Add(Me.txSearch)
        Me.groupProfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupProfiles.Location = New System.Drawing.Point(0, 0)
        Me.groupProfiles.Name = "groupProfiles"
        Me.groupProfiles.Padding = New System.Windows.Forms.Padding(0)
        Me.groupProfiles.Size = New System.Drawing.Size(245, 435)
        Me.groupProfiles.TabIndex = 0
        Me.groupProfiles.TabStop = false
        Me.groupProfiles.Text = "Profiles"
        '
        'listProfiles
        '
        Me.listProfiles.ContextMenuStrip = Me.cmsProfiles
        Me.listProfiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listProfiles.FormattingEnabled = true
        Me.listProfiles.Location = New System.Drawing.Point(0, 51)
        Me.listProfiles.Name = "listProfiles"
        Me.listProfiles.Size = New System.Drawing.Size(245, 384)
        Me.listProfiles.TabIndex = 1
        '
        'txSearch
        '
        Me.txSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.txSearch.Location = New System.Drawing.Point(0, 25)
        Me.txSearch.Name = "txSearch"
        Me.txSearch.Size = New System.Drawing.Size(245, 20)
        Me.txSearch.TabIndex = 0
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 49)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.groupProfiles)
        Me.splitMain.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.groupEdit)
        Me.splitMain.Panel2.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.splitMain.Size = New System.Drawing.Size(835, 435)
        Me.splitMain.SplitterDistance = 245
        Me.splitMain.TabIndex = 2
        '
        'groupEdit
        '
        Me.groupEdit.Controls.Add(Me.tabEdit)
        Me.groupEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupEdit.Location = New System.Drawing.Point(2, 0)
        Me.groupEdit.Name = "groupEdit"
        Me.groupEdit.Padding = New System.Windows.Forms.Padding(0)
        Me.groupEdit.Size = New System.Drawing.Size(588, 435)
        Me.groupEdit.TabIndex = 1
        Me.groupEdit.TabStop = false
        '
        'tabEdit
        '
        Me.tabEdit.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabEdit.Controls.Add(Me.tpGeneral)
        Me.tabEdit.Controls.Add(Me.tpTransformation)
        Me.tabEdit.Controls.Add(Me.tpCommunication)
        Me.tabEdit.Controls.Add(Me.tpParameter)
        Me.tabEdit.Controls.Add(Me.tpAdvanced)
        Me.tabEdit.Controls.Add(Me.tpDebug)
        Me.tabEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabEdit.Location = New System.Drawing.Point(0, 0)
        Me.tabEdit.Name = "tabEdit"
        Me.tabEdit.SelectedIndex = 0
        Me.tabEdit.Size = New System.Drawing.Size(588, 435)
        Me.tabEdit.TabIndex = 0
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.txDescription)
        Me.tpGeneral.Controls.Add(Me.txName)
        Me.tpGeneral.Controls.Add(Me.lbDescription)
        Me.tpGeneral.Controls.Add(Me.lbName)
        Me.tpGeneral.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpGeneral.Location = New System.Drawing.Point(0, 0)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpGeneral.Size = New System.Drawing.Size(580, 409)
        Me.tpGeneral.TabIndex = 0
        Me.tpGeneral.Tag = "GENERAL"
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = true
        '
        'txDescription
        '
        Me.txDescription.Location = New System.Drawing.Point(94, 56)
        Me.txDescription.Multiline = true
        Me.txDescription.Name = "txDescription"
        Me.txDescription.Size = New System.Drawing.Size(381, 161)
        Me.txDescription.TabIndex = 3
        '
        'txName
        '
        Me.txName.Location = New System.Drawing.Point(94, 27)
        Me.txName.Name = "txName"
        Me.txName.Size = New System.Drawing.Size(381, 20)
        Me.txName.TabIndex = 1
        '
        'lbDescription
        '
        Me.lbDescription.AutoSize = true
        Me.lbDescription.Location = New System.Drawing.Point(11, 56)
        Me.lbDescription.Name = "lbDescription"
        Me.lbDescription.Size = New System.Drawing.Size(60, 13)
        Me.lbDescription.TabIndex = 2
        Me.lbDescription.Text = "Description"
        '
        'lbName
        '
        Me.lbName.AutoSize = true
        Me.lbName.Location = New System.Drawing.Point(9, 30)
        Me.lbName.Name = "lbName"
        Me.lbName.Size = New System.Drawing.Size(35, 13)
        Me.lbName.TabIndex = 0
        Me.lbName.Text = "Name"
        '
        'tpTransformation
        '
        Me.tpTransformation.Controls.Add(Me.cmdStartFilterDesigner)
        Me.tpTransformation.Controls.Add(Me.cmdChooseFilter)
        Me.tpTransformation.Controls.Add(Me.lbFilterPlugIn)
        Me.tpTransformation.Controls.Add(Me.lbFilter)
        Me.tpTransformation.Controls.Add(Me.listTransform)
        Me.tpTransformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpTransformation.Location = New System.Drawing.Point(0, 0)
        Me.tpTransformation.Name = "tpTransformation"
        Me.tpTransformation.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpTransformation.Size = New System.Drawing.Size(580, 409)
        Me.tpTransformation.TabIndex = 1
        Me.tpTransformation.Tag = "TRANSFORM"
        Me.tpTransformation.Text = "Transformation"
        Me.tpTransformation.UseVisualStyleBackColor = true
        '
        'cmdStartFilterDesigner
        '
        Me.cmdStartFilterDesigner.Location = New System.Drawing.Point(439, 25)
        Me.cmdStartFilterDesigner.Name = "cmdStartFilterDesigner"
        Me.cmdStartFilterDesigner.Size = New System.Drawing.Size(125, 23)
        Me.cmdStartFilterDesigner.TabIndex = 5
        Me.cmdStartFilterDesigner.Text = "Start Filter-Designer"
        Me.cmdStartFilterDesigner.UseVisualStyleBackColor = true
        '
        'cmdChooseFilter
        '
        Me.cmdChooseFilter.Location = New System.Drawing.Point(408, 25)
        Me.cmdChooseFilter.Name = "cmdChooseFilter"
        Me.cmdChooseFilter.Size = New System.Drawing.Size(25, 23)
        Me.cmdChooseFilter.TabIndex = 4
        Me.cmdChooseFilter.Text = "..."
        Me.cmdChooseFilter.UseVisualStyleBackColor = true
        '
        'lbFilterPlugIn
        '
        Me.lbFilterPlugIn.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbFilterPlugIn.Location = New System.Drawing.Point(94, 25)
        Me.lbFilterPlugIn.Name = "lbFilterPlugIn"
        Me.lbFilterPlugIn.Size = New System.Drawing.Size(308, 23)
        Me.lbFilterPlugIn.TabIndex = 2
        '
        'lbFilter
        '
        Me.lbFilter.AutoSize = true
        Me.lbFilter.Location = New System.Drawing.Point(48, 30)
        Me.lbFilter.Name = "lbFilter"
        Me.lbFilter.Size = New System.Drawing.Size(29, 13)
        Me.lbFilter.TabIndex = 1
        Me.lbFilter.Text = "Filter"
        '
        'tpCommunication
        '
        Me.tpCommunication.Controls.Add(Me.cmdChooseExport)
        Me.tpCommunication.Controls.Add(Me.cmdChooseImport)
        Me.tpCommunication.Controls.Add(Me.lbExport)
        Me.tpCommunication.Controls.Add(Me.lbImport)
        Me.tpCommunication.Controls.Add(Me.listCommunication)
        Me.tpCommunication.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpCommunication.Location = New System.Drawing.Point(0, 0)
        Me.tpCommunication.Name = "tpCommunication"
        Me.tpCommunication.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpCommunication.Size = New System.Drawing.Size(580, 409)
        Me.tpCommunication.TabIndex = 2
        Me.tpCommunication.Tag = "COMMUNICATION"
        Me.tpCommunication.Text = "Communication"
        Me.tpCommunication.UseVisualStyleBackColor = true
        '
        'cmdChooseExport
        '
        Me.cmdChooseExport.Location = New System.Drawing.Point(408, 53)
        Me.cmdChooseExport.Name = "cmdChooseExport"
        Me.cmdChooseExport.Size = New System.Drawing.Size(25, 23)
        Me.cmdChooseExport.TabIndex = 10
        Me.cmdChooseExport.Text = "..."
        Me.cmdChooseExport.UseVisualStyleBackColor = true
        '
        'cmdChooseImport
        '
        Me.cmdChooseImport.Location = New System.Drawing.Point(408, 25)
        Me.cmdChooseImport.Name = "cmdChooseImport"
        Me.cmdChooseImport.Size = New System.Drawing.Size(25, 23)
        Me.cmdChooseImport.TabIndex = 9
        Me.cmdChooseImport.Text = "..."
        Me.cmdChooseImport.UseVisualStyleBackColor = true
        '
        'lbExport
        '
        Me.lbExport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbExport.Location = New System.Drawing.Point(94, 54)
        Me.lbExport.Name = "lbExport"
        Me.lbExport.Size = New System.Drawing.Size(308, 23)
        Me.lbExport.TabIndex = 3
        '
        'lbImport
        '
        Me.lbImport.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbImport.Location = New System.Drawing.Point(94, 25)
        Me.lbImport.Name = "lbImport"
        Me.lbImport.Size = New System.Drawing.Size(308, 23)
        Me.lbImport.TabIndex = 3
        '
        'tpParameter
        '
        Me.tpParameter.Controls.Add(Me.splitParameter)
        Me.tpParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpParameter.Location = New System.Drawing.Point(0, 0)
        Me.tpParameter.Name = "tpParameter"
        Me.tpParameter.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpParameter.Size = New System.Drawing.Size(580, 409)
        Me.tpParameter.TabIndex = 3
        Me.tpParameter.Tag = "PARAMETER"
        Me.tpParameter.Text = "Filter-Parameter"
        Me.tpParameter.UseVisualStyleBackColor = true
        '
        'splitParameter
        '
        Me.splitParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitParameter.Location = New System.Drawing.Point(3, 20)
        Me.splitParameter.Name = "splitParameter"
        '
        'splitParameter.Panel1
        '
        Me.splitParameter.Panel1.Controls.Add(Me.groupParameter)
        Me.splitParameter.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        '
        'splitParameter.Panel2
        '
        Me.splitParameter.Panel2.Controls.Add(Me.groupParamDetails)
        Me.splitParameter.Panel2.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.splitParameter.Size = New System.Drawing.Size(574, 386)
        Me.splitParameter.SplitterDistance = 206
        Me.splitParameter.TabIndex = 0
        '
        'groupParameter
        '
        Me.groupParameter.Controls.Add(Me.listParameter)
        Me.groupParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupParameter.Location = New System.Drawing.Point(0, 0)
        Me.groupParameter.Name = "groupParameter"
        Me.groupParameter.Padding = New System.Windows.Forms.Padding(0)
        Me.groupParameter.Size = New System.Drawing.Size(204, 384)
        Me.groupParameter.TabIndex = 0
        Me.groupParameter.TabStop = false
        Me.groupParameter.Text = "Parameter"
        '
        'listParameter
        '
        Me.listParameter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listParameter.FormattingEnabled = true
        Me.listParameter.Location = New System.Drawing.Point(0, 0)
        Me.listParameter.Name = "listParameter"
        Me.listParameter.Size = New System.Drawing.Size(204, 384)
        Me.listParameter.TabIndex = 1
        '
        'groupParamDetails
        '
        Me.groupParamDetails.Controls.Add(Me.ckParamDefault)
        Me.groupParamDetails.Controls.Add(Me.txParamDescription)
        Me.groupParamDetails.Controls.Add(Me.txParamValue)
        Me.groupParamDetails.Controls.Add(Me.lbParamValue)
        Me.groupParamDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupParamDetails.Location = New System.Drawing.Point(2, 0)
        Me.groupParamDetails.Name = "groupParamDetails"
        Me.groupParamDetails.Padding = New System.Windows.Forms.Padding(0)
        Me.groupParamDetails.Size = New System.Drawing.Size(362, 384)
        Me.groupParamDetails.TabIndex = 0
        Me.groupParamDetails.TabStop = false
        Me.groupParamDetails.Text = "Details"
        '
        'ckParamDefault
        '
        Me.ckParamDefault.AutoCheck = false
        Me.ckParamDefault.Enabled = false
        Me.ckParamDefault.Location = New System.Drawing.Point(14, 16)
        Me.ckParamDefault.Name = "ckParamDefault"
        Me.ckParamDefault.Size = New System.Drawing.Size(67, 17)
        Me.ckParamDefault.TabIndex = 1
        Me.ckParamDefault.Text = "default"
        Me.ckParamDefault.UseVisualStyleBackColor = true
        '
        'txParamDescription
        '
        Me.txParamDescription.Location = New System.Drawing.Point(14, 39)
        Me.txParamDescription.Multiline = true
        Me.txParamDescription.Name = "txParamDescription"
        Me.txParamDescription.ReadOnly = true
        Me.txParamDescription.Size = New System.Drawing.Size(314, 109)
        Me.txParamDescription.TabIndex = 0
        '
        'txParamValue
        '
        Me.txParamValue.Location = New System.Drawing.Point(81, 13)
        Me.txParamValue.Name = "txParamValue"
        Me.txParamValue.Size = New System.Drawing.Size(247, 20)
        Me.txParamValue.TabIndex = 1
        '
        'lbParamValue
        '
        Me.lbParamValue.AutoSize = true
        Me.lbParamValue.Location = New System.Drawing.Point(41, 16)
        Me.lbParamValue.Name = "lbParamValue"
        Me.lbParamValue.Size = New System.Drawing.Size(34, 13)
        Me.lbParamValue.TabIndex = 0
        Me.lbParamValue.Text = "Value"
        '
        'tpAdvanced
        '
        Me.tpAdvanced.Controls.Add(Me.cmdStartDesigner)
        Me.tpAdvanced.Controls.Add(Me.lbImportPlugIn)
        Me.tpAdvanced.Controls.Add(Me.lbExportPlugIn)
        Me.tpAdvanced.Controls.Add(Me.cmdShowDatastructure)
        Me.tpAdvanced.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpAdvanced.Location = New System.Drawing.Point(0, 0)
        Me.tpAdvanced.Name = "tpAdvanced"
        Me.tpAdvanced.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpAdvanced.Size = New System.Drawing.Size(580, 409)
        Me.tpAdvanced.TabIndex = 4
        Me.tpAdvanced.Tag = "ADVANCED"
        Me.tpAdvanced.Text = "Advanced"
        Me.tpAdvanced.UseVisualStyleBackColor = true
        '
        'cmdStartDesigner
        '
        Me.cmdStartDesigner.Location = New System.Drawing.Point(439, 81)
        Me.cmdStartDesigner.Name = "cmdStartDesigner"
        Me.cmdStartDesigner.Size = New System.Drawing.Size(125, 23)
        Me.cmdStartDesigner.TabIndex = 2
        Me.cmdStartDesigner.Text = "Start Datastructure-Designer"
        Me.cmdStartDesigner.UseVisualStyleBackColor = true
        '
        'lbImportPlugIn
        '
        Me.lbImportPlugIn.AutoSize = true
        Me.lbImportPlugIn.Location = New System.Drawing.Point(3, 30)
        Me.lbImportPlugIn.Name = "lbImportPlugIn"
        Me.lbImportPlugIn.Size = New System.Drawing.Size(138, 13)
        Me.lbImportPlugIn.TabIndex = 0
        Me.lbImportPlugIn.Text = "Import - Source - PlugIn(s)"
        '
        'lbExportPlugIn
        '
        Me.lbExportPlugIn.AutoSize = true
        Me.lbExportPlugIn.Location = New System.Drawing.Point(3, 59)
        Me.lbExportPlugIn.Name = "lbExportPlugIn"
        Me.lbExportPlugIn.Size = New System.Drawing.Size(143, 13)
        Me.lbExportPlugIn.TabIndex = 1
        Me.lbExportPlugIn.Text = "Export - Destination - PlugIn(s)"
        '
        'cmdShowDatastructure
        '
        Me.cmdShowDatastructure.Location = New System.Drawing.Point(439, 52)
        Me.cmdShowDatastructure.Name = "cmdShowDatastructure"
        Me.cmdShowDatastructure.Size = New System.Drawing.Size(125, 23)
        Me.cmdShowDatastructure.TabIndex = 2
        Me.cmdShowDatastructure.Text = "Show Datastructure..."
        Me.cmdShowDatastructure.UseVisualStyleBackColor = true
        '
        'tpDebug
        '
        Me.tpDebug.Controls.Add(Me.groupData)
        Me.tpDebug.Controls.Add(Me.wbView)
        Me.tpDebug.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tpDebug.Location = New System.Drawing.Point(0, 0)
        Me.tpDebug.Name = "tpDebug"
        Me.tpDebug.Padding = New System.Windows.Forms.Padding(3, 20, 3, 3)
        Me.tpDebug.Size = New System.Drawing.Size(580, 409)
        Me.tpDebug.TabIndex = 5
        Me.tpDebug.Tag = "DEBUG"
        Me.tpDebug.Text = "Debug"
        Me.tpDebug.UseVisualStyleBackColor = true
        '
        'groupData
        '
        Me.groupData.Controls.Add(Me.wbData)
        Me.groupData.Location = New System.Drawing.Point(3, 223)
        Me.groupData.Name = "groupData"
        Me.groupData.Size = New System.Drawing.Size(574, 183)
        Me.groupData.TabIndex = 2
        Me.groupData.TabStop = false
        Me.groupData.Text = "Datastructure"
        '
        'wbData
        '
        Me.wbData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbData.IsWebBrowserContextMenuEnabled = false
        Me.wbData.Location = New System.Drawing.Point(3, 16)
        Me.wbData.Name = "wbData"
        Me.wbData.Size = New System.Drawing.Size(568, 164)
        Me.wbData.TabIndex = 0
        '
        'wbView
        '
        Me.wbView.Dock = System.Windows.Forms.DockStyle.Top
        Me.wbView.IsWebBrowserContextMenuEnabled = false
        Me.wbView.Location = New System.Drawing.Point(3, 20)
        Me.wbView.Name = "wbView"
        Me.wbView.Size = New System.Drawing.Size(574, 200)
        Me.wbView.TabIndex = 1
        '
        'msMain
        '
        Me.msMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mFile, Me.mEdit, Me.mHelp, Me.mHidden})
        Me.msMain.Location = New System.Drawing.Point(0, 0)
        Me.msMain.Name = "msMain"
        Me.msMain.Size = New System.Drawing.Size(835, 24)
        Me.msMain.TabIndex = 3
        Me.msMain.Text = "MenuStrip1"
        '
        'mFile
        '
        Me.mFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miNewProfile, Me.miCloneProfile, Me.miSave, Me.miDeleteProfile, Me.tssFile1, Me.miClose})
        Me.mFile.Name = "mFile"
        Me.mFile.Size = New System.Drawing.Size(37, 20)
        Me.mFile.Text = "File"
        '
        'miNewProfile
        '
        Me.miNewProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.[New]
        Me.miNewProfile.Name = "miNewProfile"
        Me.miNewProfile.ShortcutKeyDisplayString = "Ctrl+N"
        Me.miNewProfile.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N),System.Windows.Forms.Keys)
        Me.miNewProfile.Size = New System.Drawing.Size(149, 22)
        Me.miNewProfile.Text = "New"
        '
        'miCloneProfile
        '
        Me.miCloneProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Duplicate
        Me.miCloneProfile.Name = "miCloneProfile"
        Me.miCloneProfile.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D),System.Windows.Forms.Keys)
        Me.miCloneProfile.Size = New System.Drawing.Size(149, 22)
        Me.miCloneProfile.Text = "Clone"
        '
        'miSave
        '
        Me.miSave.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Save
        Me.miSave.Name = "miSave"
        Me.miSave.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S),System.Windows.Forms.Keys)
        Me.miSave.Size = New System.Drawing.Size(149, 22)
        Me.miSave.Text = "Save"
        '
        'miDeleteProfile
        '
        Me.miDeleteProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Remove
        Me.miDeleteProfile.Name = "miDeleteProfile"
        Me.miDeleteProfile.Size = New System.Drawing.Size(149, 22)
        Me.miDeleteProfile.Text = "Delete"
        '
        'tssFile1
        '
        Me.tssFile1.Name = "tssFile1"
        Me.tssFile1.Size = New System.Drawing.Size(146, 6)
        '
        'miClose
        '
        Me.miClose.Name = "miClose"
        Me.miClose.Size = New System.Drawing.Size(149, 22)
        Me.miClose.Text = "Close"
        '
        'mEdit
        '
        Me.mEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miRefresh, Me.tssEdit1, Me.miSearch})
        Me.mEdit.Name = "mEdit"
        Me.mEdit.Size = New System.Drawing.Size(39, 20)
        Me.mEdit.Text = "Edit"
        '
        'miRefresh
        '
        Me.miRefresh.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Refresh
        Me.miRefresh.Name = "miRefresh"
        Me.miRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.miRefresh.Size = New System.Drawing.Size(166, 22)
        Me.miRefresh.Text = "Refresh"
        '
        'tssEdit1
        '
        Me.tssEdit1.Name = "tssEdit1"
        Me.tssEdit1.Size = New System.Drawing.Size(163, 6)
        '
        'miSearch
        '
        Me.miSearch.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Search
        Me.miSearch.Name = "miSearch"
        Me.miSearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F),System.Windows.Forms.Keys)
        Me.miSearch.Size = New System.Drawing.Size(166, 22)
        Me.miSearch.Text = "Search ..."
        '
        'mHelp
        '
        Me.mHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miHelp, Me.tssHelp1, Me.miAbout})
        Me.mHelp.Name = "mHelp"
        Me.mHelp.Size = New System.Drawing.Size(44, 20)
        Me.mHelp.Text = "Help"
        '
        'miHelp
        '
        Me.miHelp.Enabled = false
        Me.miHelp.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Help
        Me.miHelp.Name = "miHelp"
        Me.miHelp.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.miHelp.Size = New System.Drawing.Size(111, 22)
        Me.miHelp.Text = "Help"
        '
        'tssHelp1
        '
        Me.tssHelp1.Name = "tssHelp1"
        Me.tssHelp1.Size = New System.Drawing.Size(108, 6)
        '
        'miAbout
        '
        Me.miAbout.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Info
        Me.miAbout.Name = "miAbout"
        Me.miAbout.Size = New System.Drawing.Size(111, 22)
        Me.miAbout.Text = "About"
        '
        'tsMain
        '
        Me.tsMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNewProfile, Me.tsbSave, Me.tsbCloneProfile})
        Me.tsMain.Location = New System.Drawing.Point(0, 24)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(835, 25)
        Me.tsMain.TabIndex = 4
        Me.tsMain.Text = "ToolStrip1"
        '
        'tsbNewProfile
        '
        Me.tsbNewProfile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.[New]
        Me.tsbNewProfile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewProfile.Name = "tsbNewProfile"
        Me.tsbNewProfile.Size = New System.Drawing.Size(24, 22)
        Me.tsbNewProfile.Text = "New"
        '
        'tsbSave
        '
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Save
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(24, 22)
        Me.tsbSave.Text = "Save"
        '
        'tsbCloneProfile
        '
        Me.tsbCloneProfile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbCloneProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Duplicate
        Me.tsbCloneProfile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbCloneProfile.Name = "tsbCloneProfile"
        Me.tsbCloneProfile.Size = New System.Drawing.Size(24, 22)
        Me.tsbCloneProfile.Text = "Clone"
        '
        'listTransform
        '
        Me.listTransform.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.listTransform.Location = New System.Drawing.Point(3, 35)
        Me.listTransform.Margin = New System.Windows.Forms.Padding(0)
        Me.listTransform.Name = "listTransform"
        Me.listTransform.Size = New System.Drawing.Size(574, 352)
        Me.listTransform.TabIndex = 0
        Me.listTransform.Mode = Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.PlugInListControl.PlugInType.Transformer
        Me.listTransform.Text = "Transformers"
        '
        'listCommunication
        '
        Me.listCommunication.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.listCommunication.Location = New System.Drawing.Point(3, 35)
        Me.listCommunication.Margin = New System.Windows.Forms.Padding(0)
        Me.listCommunication.Name = "listCommunication"
        Me.listCommunication.Size = New System.Drawing.Size(574, 324)
        Me.listCommunication.TabIndex = 0
        Me.listCommunication.Mode = Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.PlugInListControl.PlugInType.Communicator
        Me.listCommunication.Text = "Communicators"
        '
        'miShowDebug
        '
        Me.miShowDebug.Checked = true
        Me.miShowDebug.CheckOnClick = true
        Me.miShowDebug.CheckState = System.Windows.Forms.CheckState.Checked
        Me.miShowDebug.Name = "miShowDebug"
        Me.miShowDebug.Size = New System.Drawing.Size(0, 0)
        Me.miShowDebug.Text = "Debug-Mode"
        '
        'mHidden
        '
        Me.mHidden.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miShowDebug, Me.miSwitchFocus})
        Me.mHidden.Name = "mHidden"
        Me.mHidden.Size = New System.Drawing.Size(49, 20)
        Me.mHidden.Text = "Hidden"
        Me.mHidden.Visible = false
        '
        'miSwitchFocus
        '
        Me.miSwitchFocus.Name = "miSwitchFocus"
        Me.miSwitchFocus.ShortcutKeyDisplayString = "Ctrl+Tab"
        Me.miSwitchFocus.Size = New System.Drawing.Size(0, 0)
        Me.miSwitchFocus.Visible = false
        '
        'cmdSearch
        '
        Me.cmdSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdSearch.Location = New System.Drawing.Point(0, 0)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(245, 25)
        Me.cmdSearch.TabIndex = 2
        Me.cmdSearch.Text = "Search"
        Me.cmdSearch.UseVisualStyleBackColor = true
        '
        'cmsProfiles
        '
        Me.cmsProfiles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiNewProfile, Me.cmiCloneProfile, Me.cmiDeleteProfile})
        Me.cmsProfiles.Name = "cmsProfiles"
        Me.cmsProfiles.Size = New System.Drawing.Size(118, 70)
        '
        'cmiNewProfile
        '
        Me.cmiNewProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.[New]
        Me.cmiNewProfile.Name = "cmiNewProfile"
        Me.cmiNewProfile.Size = New System.Drawing.Size(117, 22)
        Me.cmiNewProfile.Text = "New"
        '
        'cmiCloneProfile
        '
        Me.cmiCloneProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Duplicate
        Me.cmiCloneProfile.Name = "cmiCloneProfile"
        Me.cmiCloneProfile.Size = New System.Drawing.Size(117, 22)
        Me.cmiCloneProfile.Text = "Clone"
        '
        'cmiDeleteProfile
        '
        Me.cmiDeleteProfile.Image = Global.Jalnoto.Rennovex.Framework.Core.UI.My.Resources.Resources.Remove
        Me.cmiDeleteProfile.Name = "cmiDeleteProfile"
        Me.cmiDeleteProfile.Size = New System.Drawing.Size(117, 22)
        Me.cmiDeleteProfile.Text = "Delete"
        '
        'ProfileConfigurationDialog
        '
        Me.ClientSize = New System.Drawing.Size(835, 484)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.msMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MainMenuStrip = Me.msMain
        Me.Name = "ProfileConfigurationDialog"
        Me.Text = "Profile Configuration"
        Me.groupProfiles.ResumeLayout(false)
        Me.splitMain.Panel1.ResumeLayout(false)
        Me.splitMain.Panel2.ResumeLayout(false)
        CType(Me.splitMain,System.ComponentModel.ISupportInitialize).EndInit
        Me.splitMain.ResumeLayout(false)
        Me.groupEdit.ResumeLayout(false)
        Me.tabEdit.ResumeLayout(false)
        Me.tpGeneral.ResumeLayout(false)
        Me.tpGeneral.PerformLayout
        Me.tpTransformation.ResumeLayout(false)
        Me.tpTransformation.PerformLayout
        Me.tpCommunication.ResumeLayout(false)
        Me.tpParameter.ResumeLayout(false)
        Me.splitParameter.Panel1.ResumeLayout(false)
        Me.splitParameter.Panel2.ResumeLayout(false)
        CType(Me.splitParameter,System.ComponentModel.ISupportInitialize).EndInit
        Me.splitParameter.ResumeLayout(false)
        Me.groupParameter.ResumeLayout(false)
        Me.groupParamDetails.ResumeLayout(false)
        Me.groupParamDetails.PerformLayout
        Me.tpAdvanced.ResumeLayout(false)
        Me.tpAdvanced.PerformLayout
        Me.tpDebug.ResumeLayout(false)
        Me.groupData.ResumeLayout(false)
        Me.msMain.ResumeLayout(false)
        Me.msMain.PerformLayout
        Me.tsMain.ResumeLayout(false)
        Me.tsMain.PerformLayout
        Me.cmsProfiles.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Private WithEvents groupProfiles As System.Windows.Forms.GroupBox
    Private WithEvents listProfiles As System.Windows.Forms.ListBox
    Private WithEvents txSearch As WatermarkTextBox
    Private WithEvents splitMain As System.Windows.Forms.SplitContainer
    Private WithEvents groupEdit As System.Windows.Forms.GroupBox
    Private WithEvents tabEdit As System.Windows.Forms.TabControl
    Private WithEvents tpGeneral As System.Windows.Forms.TabPage
    Private WithEvents wbView As System.Windows.Forms.WebBrowser
    Private WithEvents tpTransformation As System.Windows.Forms.TabPage
    Private WithEvents tpCommunication As System.Windows.Forms.TabPage
    Private WithEvents msMain As System.Windows.Forms.MenuStrip
    Private WithEvents mFile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miNewProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tssFile1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents miClose As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsMain As System.Windows.Forms.ToolStrip
    Private WithEvents tsbNewProfile As System.Windows.Forms.ToolStripButton
    Private WithEvents miSave As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Private WithEvents miDeleteProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents lbDescription As System.Windows.Forms.Label
    Private WithEvents lbName As System.Windows.Forms.Label
    Private WithEvents txDescription As System.Windows.Forms.TextBox
    Private WithEvents txName As System.Windows.Forms.TextBox
    Private WithEvents mEdit As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miSearch As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents mHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miHelp As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tssHelp1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents miAbout As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miRefresh As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tssEdit1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents listTransform As PlugInListControl
    Private WithEvents listCommunication As PlugInListControl
    Private WithEvents tpParameter As System.Windows.Forms.TabPage
    Private WithEvents groupParamDetails As System.Windows.Forms.GroupBox
    Private WithEvents txParamDescription As System.Windows.Forms.TextBox
    Private WithEvents txParamValue As System.Windows.Forms.TextBox
    Private WithEvents lbParamValue As System.Windows.Forms.Label
    Private WithEvents groupParameter As System.Windows.Forms.GroupBox
    Private WithEvents listParameter As System.Windows.Forms.ListBox
    Private WithEvents tpDebug As System.Windows.Forms.TabPage
    Private WithEvents groupData As System.Windows.Forms.GroupBox
    Private WithEvents miShowDebug As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents wbData As System.Windows.Forms.WebBrowser
    Private WithEvents splitParameter As System.Windows.Forms.SplitContainer
    Private WithEvents mHidden As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents miSwitchFocus As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ckParamDefault As System.Windows.Forms.CheckBox
    Private WithEvents cmdStartDesigner As System.Windows.Forms.Button
    Private WithEvents cmdShowDatastructure As System.Windows.Forms.Button
    Private WithEvents tpAdvanced As System.Windows.Forms.TabPage
    Private WithEvents lbImportPlugIn As System.Windows.Forms.Label
    Private WithEvents lbExportPlugIn As System.Windows.Forms.Label
    Private WithEvents cmdSearch As System.Windows.Forms.Button
    Private WithEvents miCloneProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents tsbCloneProfile As System.Windows.Forms.ToolStripButton
    Private WithEvents cmdStartFilterDesigner As System.Windows.Forms.Button
    Private WithEvents cmsProfiles As System.Windows.Forms.ContextMenuStrip
    Private WithEvents cmiNewProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmiCloneProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmiDeleteProfile As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents cmdChooseFilter As System.Windows.Forms.Button
    Private WithEvents lbFilterPlugIn As System.Windows.Forms.Label
    Private WithEvents lbFilter As System.Windows.Forms.Label
    Private WithEvents lbImport As System.Windows.Forms.Label
    Private WithEvents lbExport As System.Windows.Forms.Label
    Private WithEvents cmdChooseImport As System.Windows.Forms.Button
    Private WithEvents cmdChooseExport As System.Windows.Forms.Button
End Class
End Namespace
