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

#End Region

  Private Sub table_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
  End Sub

  Public Overridable Sub RearrangeTables()
  End Sub

  ''' <summary>
  ''' All existing child controls are removed, then one ReferenceTable is created for each related
  ''' table, starting with the primary table.
  ''' </summary>
  Protected Overridable Sub UpdateReferences()
    If Me.Archive Is Nothing OrElse Me.PrimaryTable Is Nothing Then Exit Sub

    Me.SuspendLayout()
    Me.Controls.Clear()

    Dim allTable, showTable As New List(Of Common.Table)
    allTable.AddRange(Me.Archive.Tables)
    showTable.Add(Me.PrimaryTable)

    Dim refTo, refBy As Object
    Dim tbl As Common.Table
    showTable.AddRange(Me.PrimaryTable.ReferenceFrom)
    Dim relationList As List(Of ReferenceTable) = New List(Of ReferenceTable)
    For i As Integer = 1 To showTable.Count
      tbl = showTable.Item(i - 1)
      ' Every control gets its own new ReferencedThroughReferenceType instance.
      relationList.Add(ReferenceViewer.NewTable(tbl, New Common.ReferencedThroughReferenceType))
      allTable.Remove(tbl)

      refTo = tbl.ReferenceTo
      refBy = tbl.ReferenceFrom

      For Each tblRefTo As Common.Table In refTo
        ' The Contains checks keep each table in showTable only once, even when references form
        ' cycles.
        If Not showTable.Contains(tblRefTo) Then showTable.Add(tblRefTo)
      Next

      For Each tblRefBy As Common.Table In refBy
        If Not showTable.Contains(tblRefBy) Then showTable.Add(tblRefBy)
      Next
    Next

    Me.Controls.AddRange(relationList.ToArray)

    Me.LayoutTables(relationList)

    Me.ResumeLayout()
  End Sub

  Private Shared Function NewTable(ByVal tbl As Common.Table, ByVal type As ReferenceType) As ReferenceTable
    Dim ctrl As New ReferenceTable
    ctrl.Table = tbl
    ctrl.ReferenceType = type
    Return ctrl
  End Function

  ''' <summary>
  ''' Nothing is moved unless every item's type is exactly ReferenceTable. UpdateReferences always
  ''' passes at least the primary table, so ctrls(0) exists.
  ''' </summary>
  Private Sub LayoutTables(ByVal ctrls As IList)
    Dim t1, t2 As System.Type

    t1 = GetType(ReferenceTable)
    For intI As Integer = 1 To ctrls.Count
      t2 = ctrls.Item(intI - 1).GetType
      If t1 IsNot t2 Then Exit Sub
    Next

    Dim p1, p2 As Point
    Dim tbl1 As ReferenceTable = CType(ctrls(0), ReferenceTable)
    Dim tbl2 As ReferenceTable

    p1 = New Point(1, 1)
    tbl1.Location = p1

    For intI As Integer = 2 To ctrls.Count
      tbl2 = CType(ctrls(intI - 1), ReferenceTable)
      tbl2.Location = p2
      tbl1 = tbl2
    Next
  End Sub

End Class
End Namespace
