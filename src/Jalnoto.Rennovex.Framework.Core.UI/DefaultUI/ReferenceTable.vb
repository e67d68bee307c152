' Shows one table as a header with its name, above a grid listing each column's name and data
' type; the grid can be collapsed to the header alone. Setting Table clears everything through
' ResetData, which names the two data columns after the ReferenceType's LinkColumn and TypeColumn.
' It then adds one row per table column under those names, so ReferenceType has to be set before
' Table. Collapsed is read from the grid height. The shared BuildToolTip and BuildDataType
' functions supply the tooltip and type text for both the header and the grid.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Text

Namespace DefaultUI
Partial Friend Class ReferenceTable
  Inherits System.Windows.Forms.UserControl

#Region "Private Variables"
  Private m_Table As Common.Table
  Private m_ReferenceType As ReferenceType
  Private m_StartPoint As Point
  Private m_ExpandedHeight As Integer

#End Region

#Region "Constructors"
  Public Sub New()
    Me.SuspendLayout()
    Me.InitializeComponent()
    Me.ResetData()

    Me.Name = "[Unavailable]"
    ' Going through the setter puts "[Unavailable]" in the header and clears the header tooltips,
    ' because BuildToolTip returns Nothing for a missing table.
    Me.Table = Nothing
    Me.Collapsed = True
  End Sub
#End Region

#Region "Properties"
  Public Property Table() As Common.Table
    Get
      Return Me.m_Table
    End Get
    Set(ByVal Value As Common.Table)
      Me.ResetData()

      Me.m_Table = Value
      If Value IsNot Nothing Then
          Me.lbName.Text = Me.m_Table.Name
          '~~ Store data into dtData
          For Each col As Common.Column In Me.m_Table.Columns
            ' The reference's own link column is skipped by a case-sensitive name match; when
            ' LinkColumn is empty, no column is skipped.
            If Not String.IsNullOrEmpty(Me.ReferenceType.LinkColumn) AndAlso _
              String.Compare(col.Name, Me.ReferenceType.LinkColumn) = 0 Then
              'Skip LinkColumn, it is used to create the relation
            Else
              Dim rowNew As DataRow
              rowNew = Me.dtData.NewRow
              rowNew.BeginEdit()
              ' Each remaining column becomes one row: its name goes in the link column and its
              ' type text in the type column, both addressed by the names ResetData gave the data
              ' columns.
              rowNew(Me.ReferenceType.LinkColumn) = col.Name
              rowNew(Me.ReferenceType.TypeColumn) = ReferenceTable.BuildDataType(col)
              rowNew.EndEdit()
              Me.dtData.Rows.Add(rowNew)
            End If
          Next
      Else
          Me.lbName.Text = "[Unavailable]"
      End If
      Me.ttData.SetToolTip(Me, ReferenceTable.BuildToolTip(Me.Table))
      Me.ttData.SetToolTip(Me.lbExpander, ReferenceTable.BuildToolTip(Me.Table))
      Me.ttData.SetToolTip(Me.lbName, ReferenceTable.BuildToolTip(Me.Table))
      Me.ttData.SetToolTip(Me.panelHeader, ReferenceTable.BuildToolTip(Me.Table))

      Me.CheckUIState()
    End Set
  End Property

  Public Property ReferenceType() As ReferenceType
    Get
      Return Me.m_ReferenceType
    End Get
    Set(ByVal Value As ReferenceType)
      Me.m_ReferenceType = Value
    End Set
  End Property

  ''' <summary>
  ''' There is no backing field. The state is read from the grid height, and the setter acts only
  ''' when that state differs: collapsing shrinks the control to its header (the grid fills the
  ''' rest), expanding autosizes the columns and restores the height it had before collapsing.
  ''' </summary>
  Public Property Collapsed() As Boolean
    Get
      Return Me.gridData.Height = 0
    End Get
    Set(ByVal Value As Boolean)
      'Collapse/Expand Grid
      Me.lbExpander.Image = IIf(Value, My.Resources.expand, My.Resources.collapse)

      If Me.Collapsed <> Value Then
        If Not Value Then Me.AutoSizeContent()
        If Value Then Me.m_ExpandedHeight = Me.Height
        ' Example: with Height 200 and a grid 150 high, collapsing stores 200 and sets 50;
        ' expanding sets the height back to 200.
        Me.Height = IIf(Value, Me.Height - Me.gridData.Height, Me.m_ExpandedHeight)
        Me.Refresh()
      End If
    End Set
  End Property

#End Region

#Region "Events"
  ''' <summary>
  ''' Swapping the header colors marks the table that holds focus, and the LostFocus handler swaps
  ''' them back. AcceptChanges commits pending row changes in dtData.
  ''' </summary>
  Private Sub gridData_GotFocus(ByVal sender As Object, ByVal e As EventArgs)
    Me.lbName.BackColor = Me.panelHeader.ForeColor
    Me.lbName.ForeColor = Me.panelHeader.BackColor
    Me.dtData.AcceptChanges()
  End Sub

  Private Sub gridData_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
    Me.lbName.BackColor = Me.panelHeader.BackColor
    Me.lbName.ForeColor = Me.panelHeader.ForeColor
  End Sub

  Private Sub gridData_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    Me.CheckGridToolTip(Me.gridData.HitTest(e.X, e.Y))
  End Sub

  Private Sub lbExpander_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    ' After the toggle, the parent viewer, found through UIHelper, lays out all tables again,
    ' because this table's height has changed.
    If MyBase.Height > 0 Then
      Me.Collapsed = Not Me.Collapsed
      UIHelper.GetParentReferenceViewer(Me).RearrangeTables()
    End If
  End Sub

  Private Sub lbName_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    ' Unlike the expander, this toggle leaves the other tables where they are.
    Me.Collapsed = Not Me.Collapsed
  End Sub

  Private Sub lb_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    ' Moving focus into the grid lets its focus handling switch the header colors.
    Me.gridData.Focus()
  End Sub

  Private Sub lbName_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
  End Sub

  Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
    Me.ResetData()
    MyBase.OnFontChanged(e)
  End Sub

  Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
    MyBase.OnLostFocus(e)
    Me.gridData.CurrentCell = Nothing
  End Sub

  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    MyBase.OnGotFocus(e)
    If Me.gridData.Rows.Count > 0 Then
      Me.gridData.CurrentCell = Me.gridData.Rows(0).Cells(0)
    End If
  End Sub

#End Region

#Region "Procedures and Functions"
  Private Sub ResetData()
    'Clean Grid
    Me.gridData.Rows.Clear()
    Me.dtData.Rows.Clear()
    Me.dtData.Columns(0).ColumnName = IIf(Me.ReferenceType Is Nothing, Me.dtData.Columns(0).ColumnName, Me.ReferenceType.LinkColumn)
    Me.dtData.Columns(1).ColumnName = IIf(Me.ReferenceType Is Nothing, Me.dtData.Columns(1).ColumnName, Me.ReferenceType.TypeColumn)

    'Set Size
    Me.gridData.ColumnHeadersHeight = Me.Font.Height
    Me.gridData.RowTemplate.Height = Me.Font.Height
    ' For example, a font height of 13 gives minimum widths of 13 and 26 pixels. The grid makes
    ' its columns only once it is bound (shown), so they may not exist yet.
    If Me.gridData.Columns.Count > 1 Then
    Me.gridData.Columns(0).MinimumWidth = Me.Font.Height
    Me.gridData.Columns(1).MinimumWidth = (Me.Font.Height * 2)
    Me.gridData.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
    Me.gridData.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
    End If
    Me.gridData.ResumeLayout()

    Me.lbName.Font = Me.Font
    Me.panelHeader.Height = Me.Font.Height
    Me.ResumeLayout()
  End Sub

  Private Sub CheckUIState()
    Me.gridData.ReadOnly = (Me.dtData.Rows.Count <= 0)
  End Sub

  Private Sub CheckGridToolTip(ByVal hit As DataGridView.HitTestInfo)
    ' The header tooltips are cleared on each mouse move over the grid, and only the Table setter
    ' sets them again.
    Me.ttData.SetToolTip(Me, Nothing)
    Me.ttData.SetToolTip(Me.panelHeader, Nothing)
    Me.ttData.SetToolTip(Me.lbExpander, Nothing)
    Me.ttData.SetToolTip(Me.lbName, Nothing)
    ' Cell tooltips are turned off when the pointer is outside every grid element or the grid has
    ' no rows.
    If hit.Type = DataGridViewHitTestType.None OrElse Me.dtData.Rows.Count <= 0 Then
      Me.gridData.ShowCellToolTips = False
    Else
      '~~ Show tooltip
      Me.gridData.ShowCellToolTips = True

      If hit.ColumnIndex >= 0 AndAlso hit.RowIndex >= 0 Then
        ' Whichever cell of a row is hovered, the column name comes from that row's first cell and
        ' is looked up in Table, so the tooltip describes that table column.
        Dim column As Common.Column = Me.Table.GetColumn(CStr(Me.gridData(0, hit.RowIndex).Value))
        Me.ttData.SetToolTip(Me.gridData, ReferenceTable.BuildToolTip(column))
      End If
    End If
  End Sub

  Private Sub AutoSizeContent()
    'Current table has a default size of almost zero
    Me.lbName.Font = Me.Font
    Me.gridData.Font = Me.Font

    If Me.ReferenceType IsNot Nothing AndAlso Me.gridData.Columns.Count > 1 Then
      Using g As Graphics = Me.CreateGraphics
        ' Each column's minimum width is the measured width of its header name, so autosizing
        ' cannot make it narrower than that name.
        Me.gridData.Columns(0).MinimumWidth = MeasureDisplayStringWidth(g, _
            Me.ReferenceType.LinkColumn.Trim, Me.Font)
        Me.gridData.Columns(1).MinimumWidth = MeasureDisplayStringWidth(g,
            Me.ReferenceType.TypeColumn.Trim, Me.Font)
      End Using
    End If
    ' Sizing to all cells once and then switching the mode to None keeps the computed widths as
    ' fixed widths.
    CType(Me.gridData, ISupportInitialize).BeginInit()
    Me.gridData.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
    Me.gridData.Refresh()
    CType(Me.gridData, ISupportInitialize).EndInit()
    CType(Me.gridData, ISupportInitialize).BeginInit()
    Me.gridData.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
    If Me.gridData.Columns.Count > 1 Then
    ' Adds 7 pixels of padding to each column; a column autosized to 80 ends at 87.
    Me.gridData.Columns(0).Width += 7
    Me.gridData.Columns(1).Width += 7
    End If
    CType(Me.gridData, ISupportInitialize).EndInit()
  End Sub

#End Region

#Region "Shared Functions"
  ''' <summary>
  ''' Example: schema "dbo" and name "Orders" give "dbo", a line break, then "Name: Orders". A
  ''' missing table gives Nothing, which clears a tooltip.
  ''' </summary>
  Private Shared Function BuildToolTip(ByVal tbl As Common.Table) As String
    If tbl Is Nothing Then Return Nothing

    Dim sb As New StringBuilder
    sb.Append(tbl.Schema)
    sb.Append(Environment.NewLine)
    sb.Append("Name: ")
    sb.Append(tbl.Name)
    Return sb.ToString
  End Function

  ''' <summary>
  ''' Gives "Name: " with the column name, a line break, then "Data type: " with BuildDataType's
  ''' text.
  ''' </summary>
  Private Shared Function BuildToolTip(ByVal col As Common.Column) As String
    If col Is Nothing Then Return Nothing

    Dim sb As New StringBuilder
    sb.Append("Name: ")
    sb.Append(col.Name)
    sb.Append(Environment.NewLine)
    sb.Append("Data type: ")
    sb.Append(ReferenceTable.BuildDataType(col))
    Return sb.ToString
  End Function

  ''' <summary>
  ''' Example: a column whose DataType.Name is "String", with Length 50 and AllowNull False, gives
  ''' "String(50) NOT NULLABLE". The length is added only for STRING in any letter case, so a
  ''' nullable Int32 column gives just "Int32".
  ''' </summary>
  Private Shared Function BuildDataType(ByVal col As Common.Column) As String
    If col Is Nothing Then Return Nothing

    Dim sb As New StringBuilder
    sb.Append(col.DataType.Name)
    If col.DataType.Name.Equals("STRING", StringComparison.CurrentCultureIgnoreCase) Then
      sb.Append("(")
      sb.Append(col.Length)
      sb.Append(")")
    End If
    If Not col.AllowNull Then
      sb.Append(" NOT NULLABLE")
    End If
    Return sb.ToString
  End Function

#End Region

End Class
End Namespace
