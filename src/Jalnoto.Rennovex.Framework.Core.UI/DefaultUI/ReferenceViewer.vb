Imports System.ComponentModel

Namespace DefaultUI
Public Partial Class ReferenceViewer
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Private Variables"
  Private m_Archive As Common.Archive
    Private m_PrimaryTable As Common.Table
#End Region

#Region "Constructors"
  Public Sub New()
    ' This call is required by the designer.
    InitializeComponent()
  End Sub
#End Region

#Region "Events"
  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  Protected Overridable Sub OnPropertyChanged(ByVal e As System.ComponentModel.PropertyChangedEventArgs)
    RaiseEvent PropertyChanged(Me, e)
  End Sub
#End Region

#Region "Properties"
  <Browsable(False)> _
  Public Overridable Property Archive() As Common.Archive
    <DebuggerStepThrough()> _
    Get
      Return Me.m_Archive
    End Get
    <DebuggerStepThrough()> _
    Set(ByVal value As Common.Archive)
      Me.m_Archive = value
    End Set
  End Property

  <Browsable(False)> _
  Public Overridable Property PrimaryTable() As Common.Table
    <DebuggerStepThrough()> _
    Get
      Return Me.m_PrimaryTable
    End Get
    Set(ByVal value As Common.Table)
      ' Setting this rebuilds the table controls at once. Archive must already be set, or the
      ' rebuild is skipped.
      Me.m_PrimaryTable = value
      Me.UpdateReferences()
    End Set
  End Property

  ''' <summary>
  ''' Table is not the child of ReferenceViewer
  ''' </summary>
  <Browsable(False)> _
  Public Overridable Property SelectedTable() As Common.Table
    Get
      Dim tbl As ReferenceTable = UIHelper.GetParentReferenceTable(Me)
      If tbl Is Nothing Then
        Return Nothing
      Else
        Return tbl.Table
      End If
    End Get
    Set(ByVal value As Common.Table)
      If value Is Nothing Then Exit Property

      UIHelper.GetReferenceTableForTable(value, Me).Focus()
    End Set
  End Property

  Private m_SelectedReference As Integer = -1
  Private m_TableEntry As Common.ArchiveEntry
  Private m_FullRowSelect As Boolean
  Private m_ShowLines As Boolean

  ''' <summary>
  ''' Kept for the tree-like designer settings of the host form; the diagram draws no lines.
  ''' </summary>
  <Browsable(False)> _
  Public Property FullRowSelect() As Boolean
    Get
      Return m_FullRowSelect
    End Get
    Set(ByVal value As Boolean)
      m_FullRowSelect = value
    End Set
  End Property

  <Browsable(False)> _
  Public Property ShowLines() As Boolean
    Get
      Return m_ShowLines
    End Get
    Set(ByVal value As Boolean)
      m_ShowLines = value
    End Set
  End Property

  ''' <summary>
  ''' The reference (row id of a reference table) the viewer points at; -1 when none.
  ''' </summary>
  <Browsable(False)> _
  Public Property SelectedReference() As Integer
    Get
      Return m_SelectedReference
    End Get
    Set(ByVal value As Integer)
      m_SelectedReference = value
      Me.OnPropertyChanged(New PropertyChangedEventArgs("SelectedReference"))
    End Set
  End Property

  ''' <summary>
  ''' The archive entry of the shown table; the table named like the entry becomes the primary
  ''' table.
  ''' </summary>
  <Browsable(False)> _
  Public Property TableEntry() As Common.ArchiveEntry
    Get
      Return m_TableEntry
    End Get
    Set(ByVal value As Common.ArchiveEntry)
      m_TableEntry = value
      If value Is Nothing OrElse Me.Archive Is Nothing Then Exit Property
      Dim tbl As Common.Table = Me.Archive.Tables.Find(System.IO.Path.GetFileNameWithoutExtension(value.Name))
      If tbl IsNot Nothing Then Me.PrimaryTable = tbl
    End Set
  End Property

  ''' <summary>
  ''' Selects a table (Table) or a reference (Integer).
  ''' </summary>
  Public Sub SelectObject(ByVal obj As Object)
    If TypeOf obj Is Common.Table Then
      If UIHelper.GetReferenceTableForTable(CType(obj, Common.Table), Me) Is Nothing Then Me.PrimaryTable = CType(obj, Common.Table)
      Me.SelectedTable = CType(obj, Common.Table)
    ElseIf TypeOf obj Is Integer Then
      Me.SelectedReference = CType(obj, Integer)
    End If
  End Sub

#End Region

  ''' <summary>
  ''' A double-clicked table becomes the primary table.
  ''' </summary>
  Private Sub table_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Dim tbl As ReferenceTable = UIHelper.GetParentReferenceTable(TryCast(sender, Control))
    If tbl Is Nothing OrElse tbl.Table Is Nothing OrElse tbl.Table Is Me.PrimaryTable Then Exit Sub
    Me.PrimaryTable = tbl.Table
  End Sub

  Public Overridable Sub RearrangeTables()
    Dim tables As New List(Of ReferenceTable)
    For Each c As Control In Me.Controls
      If TypeOf c Is ReferenceTable Then tables.Add(CType(c, ReferenceTable))
    Next
    If tables.Count = 0 Then Exit Sub
    Me.LayoutTables(tables)
  End Sub

  ''' <summary>
  ''' All existing child controls are disposed, then one ReferenceTable is created for each related
  ''' table, starting with the primary table.
  ''' </summary>
  Protected Overridable Sub UpdateReferences()
    If Me.Archive Is Nothing OrElse Me.PrimaryTable Is Nothing Then Exit Sub

    Me.SuspendLayout()
    ' The old table controls are released, not only removed.
    For Each c As Control In Me.Controls.Cast(Of Control)().ToArray()
      c.Dispose()
    Next
    Me.Controls.Clear()

    Dim showTable As New List(Of Common.Table)
    showTable.Add(Me.PrimaryTable)

    Dim tbl As Common.Table
    showTable.AddRange(Me.PrimaryTable.ReferenceFrom)
    Dim relationList As List(Of ReferenceTable) = New List(Of ReferenceTable)
    ' showTable grows while it is walked, so the bound is read on every pass.
    Dim i As Integer = 0
    Do While i < showTable.Count
      i += 1
      tbl = showTable.Item(i - 1)
      ' Every control gets its own new ReferencedThroughReferenceType instance.
      relationList.Add(ReferenceViewer.NewTable(tbl, New Common.ReferencedThroughReferenceType))
      ' Room for the header and one line per column.
      relationList(relationList.Count - 1).Size = New Size(260, Math.Min(320, (tbl.Columns.Count + 2) * (Me.Font.Height + 6) + 24))
      AddHandler relationList(relationList.Count - 1).DoubleClick, AddressOf Me.table_DoubleClick

      For Each tblRefTo As Common.Table In tbl.ReferenceTo
        ' The Contains checks keep each table in showTable only once, even when references form
        ' cycles.
        If Not showTable.Contains(tblRefTo) Then showTable.Add(tblRefTo)
      Next

      For Each tblRefBy As Common.Table In tbl.ReferenceFrom
        If Not showTable.Contains(tblRefBy) Then showTable.Add(tblRefBy)
      Next
    Loop

    Me.Controls.AddRange(relationList.ToArray)

    Me.LayoutTables(relationList)

    Me.ResumeLayout()
  End Sub

  Private Shared Function NewTable(ByVal tbl As Common.Table, ByVal type As ReferenceType) As ReferenceTable
    Dim ctrl As New ReferenceTable
    ' The Table setter builds the rows with the reference type's column names.
    ctrl.ReferenceType = type
    ctrl.Table = tbl
    Return ctrl
  End Function

  ''' <summary>
  ''' Nothing is moved unless every item's type is exactly ReferenceTable. UpdateReferences always
  ''' passes at least the primary table, so ctrls(0) exists.
  ''' </summary>
  Private Sub LayoutTables(ByVal ctrls As IList)
    For intI As Integer = 1 To ctrls.Count
      If ctrls.Item(intI - 1).GetType IsNot GetType(ReferenceTable) Then Exit Sub
    Next

    Dim p1, p2 As Point
    Dim tbl1 As ReferenceTable = CType(ctrls(0), ReferenceTable)
    Dim tbl2 As ReferenceTable

    p1 = New Point(1, 1)
    tbl1.Location = p1

    For intI As Integer = 2 To ctrls.Count
      tbl2 = CType(ctrls(intI - 1), ReferenceTable)
      ' Left to right, a new row when the next table would leave the visible width.
      p2 = New Point(tbl1.Right + 30, tbl1.Top)
      If Me.ClientSize.Width > 0 AndAlso p2.X + tbl2.Width > Me.ClientSize.Width Then p2 = New Point(1, tbl1.Bottom + 30)
      tbl2.Location = p2
      tbl1 = tbl2
    Next
  End Sub

End Class
End Namespace
