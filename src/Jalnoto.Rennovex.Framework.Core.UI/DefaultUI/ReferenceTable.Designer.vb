Imports System.ComponentModel

Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReferenceTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
          If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New ComponentModel.Container
    Me.dsData = New DataSet()
    Me.panelHeader = New Panel()
    Me.lbExpander = New Label()
    Me.lbName = New Label()
    Me.gridData = New DataGridView()
    Me.dtData = New DataTable("dtData")
    Me.ttData = New ToolTip(Me.components)
    '
    '~~ 
    '
    If Not Me.Table Is Nothing Then
      Me.ttData.SetToolTip(Me, Me.Table.Schema)
      Me.ttData.SetToolTip(Me.lbExpander, Me.Table.Schema)
      Me.ttData.SetToolTip(Me.lbName, Me.Table.Schema)
      Me.ttData.SetToolTip(Me.panelHeader, Me.Table.Schema)
    End If
    '
    '~~ dtData
    '
    Me.dsData.Tables.Add(Me.dtData)
    Dim strName As String = "Name"
    Dim strType As String = "Type"
    If Me.ReferenceType IsNot Nothing Then
      strName = Me.ReferenceType.LinkColumn
      strType = Me.ReferenceType.TypeColumn
    End If
    Me.dtData.Columns.Add(New DataColumn(strName, GetType(String)))
    Me.dtData.Columns.Add(New DataColumn(strType, GetType(String)))
    Me.dtData.Columns.Add(New DataColumn("Data Point", GetType(String)))
    Me.dtData.Columns.Add(New DataColumn("Secondary Key", GetType(String)))
    Me.dtData.PrimaryKey = New DataColumn() {Me.dtData.Columns(0)}
    AddHandler Me.dtData.RowChanged, AddressOf Me.CheckUIState
    AddHandler Me.dtData.RowDeleted, AddressOf Me.CheckUIState
    AddHandler Me.dtData.TableNewRow, AddressOf Me.CheckUIState
    '
    '~~ gridData
    '
    Me.gridData.GridColor = SystemColors.ActiveBorder
    Me.gridData.BorderStyle = BorderStyle.Fixed3D
    Me.gridData.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
    Me.gridData.EditMode = DataGridViewEditMode.EditProgrammatically
    Me.gridData.ReadOnly = True
    Me.gridData.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
    Me.gridData.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
    Me.gridData.RowTemplate.Resizable = DataGridViewTriState.False
    Me.gridData.Dock = DockStyle.Fill
    Me.gridData.TabStop = False
    Me.gridData.ShowCellToolTips = False
    Me.gridData.AllowUserToOrderColumns = False
    Me.gridData.AllowUserToAddRows = False
    Me.gridData.AllowUserToResizeColumns = False
    Me.gridData.AllowUserToResizeRows = False
    Me.gridData.BackgroundColor = Color.White
    Me.gridData.DataSource = Me.dsData
    Me.gridData.DataMember = "dtData"
    AddHandler Me.gridData.GotFocus, AddressOf Me.gridData_GotFocus
    AddHandler Me.gridData.LostFocus, AddressOf Me.gridData_LostFocus
    AddHandler Me.gridData.MouseMove, AddressOf Me.gridData_MouseMove
    '
    '~~ lbExpander
    '
    Me.lbExpander.AutoSize = True
    Me.lbExpander.Dock = DockStyle.Left
    Me.lbExpander.ImageAlign = ContentAlignment.MiddleLeft
    Me.lbExpander.Image = Nothing
    Me.lbExpander.BackColor = Me.panelHeader.BackColor
    Me.lbExpander.ForeColor = Me.panelHeader.ForeColor
    Me.lbExpander.TabIndex = 0
    Me.lbExpander.TabStop = False
    Me.lbExpander.Margin = New Padding(1, 1, 1, 1)
    Me.lbExpander.Padding = New Padding(1, 0, 0, 0)
    AddHandler Me.lbExpander.DoubleClick, AddressOf Me.lbExpander_DoubleClick
    AddHandler Me.lbExpander.MouseDown, AddressOf Me.lb_MouseDown
    '
    '~~ lbName
    '
    Me.lbName.Anchor = AnchorStyles.Left Or AnchorStyles.Right
    Me.lbName.Dock = DockStyle.Fill
    Me.lbName.AutoEllipsis = True
    Me.lbName.AutoSize = False
    Me.lbName.ImageAlign = ContentAlignment.MiddleLeft
    Me.lbName.BackColor = Me.panelHeader.BackColor
    Me.lbName.ForeColor = Me.panelHeader.ForeColor
    Me.lbName.TabIndex = 1
    Me.lbName.TabStop = False
    Me.lbName.AllowDrop = True
    Me.lbName.Margin = New Padding(1, 1, 1, 1)
    AddHandler Me.lbName.DoubleClick, AddressOf Me.lbName_DoubleClick
    AddHandler Me.lbName.MouseMove, AddressOf Me.lbName_MouseMove
    AddHandler Me.lbName.MouseDown, AddressOf Me.lb_MouseDown
    '
    '~~ panelHeader
    '
    Me.panelHeader.AllowDrop = True
    Me.panelHeader.Controls.Add(Me.lbName)
    Me.panelHeader.Controls.Add(Me.lbExpander)
    Me.panelHeader.Dock = DockStyle.Top
    Me.panelHeader.Height = 19
    Me.panelHeader.TabIndex = 0
    Me.panelHeader.TabStop = False
    Me.panelHeader.Margin = New Padding(0)
    Me.panelHeader.Padding = New Padding(0)
    '
    '~~ ReferenceTable
    '
    Me.AllowDrop = False
    Me.Controls.Add(Me.gridData)
    Me.Controls.Add(Me.panelHeader)
    Me.BackColor = SystemColors.Control
    Me.ForeColor = Color.Black
    MyBase.SetStyle(ControlStyles.ResizeRedraw, True)
    MyBase.SetStyle(ControlStyles.UserPaint, True)
    MyBase.UpdateStyles()
    Me.Cursor = Cursors.Default
    Me.Margin = New Padding(1, 1, 1, 1)
    AddHandler Me.GotFocus, AddressOf Me.gridData.Focus
    '
    '~~ Table
    '
    Me.ReferenceType = New ReferenceType(String.Empty, True)
  End Sub

  Private WithEvents dsData As DataSet
  Private WithEvents panelHeader As Panel
  Private WithEvents lbExpander As Label
  Private WithEvents lbName As Label
  Private WithEvents gridData As DataGridView
  Private WithEvents dtData As DataTable
  Private WithEvents ttData As ToolTip

End Class
End Namespace
