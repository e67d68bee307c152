' Draws the lines linking two ReferenceTable controls and keeps this control sized to the box
' around both tables. ConnectTables hooks each table's LocationChanged and SizeChanged events, so
' every move or resize reruns RecalcDimensions to reset the bounds. OnPaint turns the tables'
' positions into local coordinates and draws a main line, plus extra segments for outgoing
' references. Nothing is sized or drawn until both tables are set.
Imports System.Drawing.Drawing2D

Namespace DefaultUI
Friend Partial Class ReferenceRelation
  Inherits System.Windows.Forms.UserControl

  Private m_Table1 As ReferenceTable
  Private m_Table2 As ReferenceTable
  Private m_LeftTop As Boolean

  Public Sub New()
    Me.New(Nothing, Nothing)
  End Sub

  Public Sub New(ByVal table1 As ReferenceTable, ByVal table2 As ReferenceTable)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    ConnectTables(table1, table2)
  End Sub

  Protected Overloads Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
    Get
      Dim cp As CreateParams = MyBase.CreateParams
      cp.ExStyle = cp.ExStyle Or 32
      Return cp
    End Get
  End Property

  ''' <summary>
  ''' Skipping the base call leaves the background unfilled, so only the lines from OnPaint cover
  ''' what lies behind the control.
  ''' </summary>
  Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    'Do nothing
  End Sub

  Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
    Me.DrawRelation(e)
  End Sub

  Private Sub table_LocationChanged(ByVal sender As Object, ByVal e As EventArgs)
    Me.RecalcDimensions()
  End Sub

  Private Sub table_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
    Me.RecalcDimensions()
  End Sub

  Public Sub ConnectTables(ByVal table1 As ReferenceTable, ByVal table2 As ReferenceTable)
    ' The old tables are unhooked before the fields are replaced, so a dropped table no longer
    ' resizes this control. Nothing on either side is accepted.
    RemoveHandlers(Me.m_Table1)
    RemoveHandlers(Me.m_Table2)
    Me.m_Table1 = table1
    Me.m_Table2 = table2
    AddHandlers(Me.m_Table1)
    AddHandlers(Me.m_Table2)
    Me.RecalcDimensions()
  End Sub

  Private Sub AddHandlers(ByVal table As ReferenceTable)
    If table Is Nothing Then Exit Sub
    AddHandler table.LocationChanged, AddressOf Me.table_LocationChanged
    AddHandler table.SizeChanged, AddressOf Me.table_SizeChanged
  End Sub

  Private Sub RemoveHandlers(ByVal table As ReferenceTable)
    If table Is Nothing Then Exit Sub
    RemoveHandler table.LocationChanged, AddressOf Me.table_LocationChanged
    RemoveHandler table.SizeChanged, AddressOf Me.table_SizeChanged
  End Sub

  ''' <summary>
  ''' Example: table1 at (10,20) sized 100x50 and table2 at (200,5) sized 80x40 give left 10, top 5,
  ''' right max(110,280)=280 and bottom max(70,45)=70. The bounds become (10,5,270,65).
  ''' </summary>
  Private Sub RecalcDimensions()
    If Me.m_Table1 Is Nothing OrElse Me.m_Table2 Is Nothing Then Exit Sub

    Dim l1 As Integer = Me.m_Table1.Location.X
    Dim w1 As Integer = Me.m_Table1.Size.Width
    Dim t1 As Integer = Me.m_Table1.Location.Y
    Dim h1 As Integer = Me.m_Table1.Size.Height
    Dim l2 As Integer = Me.m_Table2.Location.X
    Dim w2 As Integer = Me.m_Table2.Size.Width
    Dim t2 As Integer = Me.m_Table2.Location.Y
    Dim h2 As Integer = Me.m_Table2.Size.Height
    Dim minLeft As Integer
    Dim minTop As Integer
    Dim maxRight As Integer
    Dim maxBottom As Integer

    minLeft = IIf(l1 < l2, l1, l2)
    maxRight = IIf((l1 + w1) > (l2 + w2), l1 + w1, l2 + w2)
    minTop = IIf(t1 < t2, t1, t2)
    maxBottom = IIf((t1 + h1) > (t2 + h2), t1 + h1, t2 + h2)
    MyBase.SetBounds(minLeft, minTop, maxRight - minLeft, maxBottom - minTop)
  End Sub

  Private Sub DrawRelation(ByVal e As PaintEventArgs)
    If Me.m_Table1 Is Nothing OrElse Me.m_Table2 Is Nothing Then Exit Sub

    Dim p1, p2 As Point
    Dim points1, points2 As New List(Of Point)
    Dim path As GraphicsPath
    Dim penInfo As New PenInfo

    '~~ Get head and tail points, in this control's coordinates
    p1 = Me.m_Table1.Location - New Size(Me.Location)
    Me.m_LeftTop = p1.X > .5
    ' Subtracting this control's location gives local coordinates: a table at (50,30), with this
    ' control at (10,5), lands at (40,25).
    p2 = Me.m_Table2.Location - New Size(Me.Location)

    '~~ Get explicit waypoints
    If Me.m_Table1.ReferenceType.IsOutgoingReference Then
      'Line from Middle1 to Link1 => Link2 to Middle2
      Dim p21 As Point
      ' For an outgoing reference, both ends move right by their LeftOffset. A break point is then
      ' placed BREAK_LENGTH right of the start and another BREAK_LENGTH left of the end.
      p1.X += Me.m_Table1.ReferenceType.LeftOffset
      p21 = p1
      p21.X += ReferenceTypeInfo.BREAK_LENGTH
      Dim p12 As Point
      p2.X += Me.m_Table2.ReferenceType.LeftOffset
      p12 = p2
      p12.X -= ReferenceTypeInfo.BREAK_LENGTH

      points1.Add(p21)
      points2.Add(p12)

      ' This point's partner in points2 comes from the second branch. In all four outgoing/not
      ' cases, both lists end equal in length (3, 2, 2 or 1 entries), which the drawing loop
      ' relies on.
      points1.Add(p12)
    Else
      'Line from Link to Middle
      points1.Add(p2)
    End If

    If Me.m_Table2.ReferenceType.IsOutgoingReference Then
      'Line from Middle1 to Link1 => Link2 to Middle2
      Dim p21 As Point
      ' The offsets are added once, here only when the branch above has not added them.
      If Not Me.m_Table1.ReferenceType.IsOutgoingReference Then p1.X += Me.m_Table1.ReferenceType.LeftOffset
      p21 = p1
      p21.X += ReferenceTypeInfo.BREAK_LENGTH
      Dim p12 As Point
      If Not Me.m_Table1.ReferenceType.IsOutgoingReference Then p2.X += Me.m_Table2.ReferenceType.LeftOffset
      p12 = p2
      p12.X -= ReferenceTypeInfo.BREAK_LENGTH

      points1.Add(p21)
      points2.Add(p12)

      points2.Add(p2)
    Else
      'Line from Link to Middle
      points2.Add(p1)
    End If

    ' The swap comes after both lists are built, so it only changes the main line.
    If p1.X = p2.X Then
      '~~ Difference = 4, p1.x < p2.x
      p1.X -= 4
      Dim temp As Point = p1
      p1 = p2
      p2 = temp
    End If

    ' Each segment is a separate GraphicsPath with its own figure, so the segments are not joined
    ' end to end before PenInfo collects them.
    path = New GraphicsPath
    path.StartFigure()
    path.AddLine(p1, p2)
    penInfo.AddPath(path)
    For intI As Integer = 0 To points1.Count - 1
      path = New GraphicsPath
      path.StartFigure()
      path.AddLine(points1(intI), points2(intI))
      penInfo.AddPath(path)
    Next

    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
    e.Graphics.DrawPath(penInfo.Pen, penInfo.Path)
  End Sub

End Class
End Namespace
