' Exposes a System.Data.DataTable to COM, handing out its rows and columns as ComCollection lists
' of ComDataRow and ComDataColumn wrappers. Each list is built on the first read of Rows or
' Columns and then cached. The New, Add and Remove methods change the DataTable first and mirror
' the change in a cache only if that cache already exists. Changes made to the DataTable by other
' code after a cache is built do not show in it.
#Region "Public ComDataTable"

<Microsoft.VisualBasic.ComClass(ComDataTable.ClassId, ComDataTable.InterfaceId, ComDataTable.EventsId)> _
Public NotInheritable Class ComDataTable
    Implements System.IDisposable


    Public Sub New()
    End Sub

    Friend Sub New(ByVal dt As System.Data.DataTable)
        MyBase.New()
        Me.DataTable = dt
    End Sub
    Private m_DataTable As System.Data.DataTable

    Friend Property DataTable() As System.Data.DataTable
        Get
            Return Me.m_DataTable
        End Get
        Set(ByVal Value As System.Data.DataTable)
            Me.m_DataTable = Value
        End Set
    End Property

    Private m_Columns As ComCollection
    Private m_Rows As ComCollection

    Public ReadOnly Property TableName() As String
        Get
            Return Me.DataTable.TableName
        End Get
    End Property

    Public ReadOnly Property Rows() As ComCollection
        Get
            'Perform the dataset copy lazy rows collection
            If (Me.m_Rows Is Nothing) Then
                ' Built from the rows present at this moment, so with three rows Count stays 3
                ' until NewRow, AddRow or RemoveRow changes it.
                Me.m_Rows = New ComCollection()
                Dim dr As System.Data.DataRow
                For Each dr In Me.DataTable.Rows
                    Me.m_Rows.Add(New ComDataRow(dr))
                Next
            End If
            Return Me.m_Rows
        End Get
    End Property

    Public ReadOnly Property Columns() As ComCollection
        Get
            'Perform the dataset copy lazy columns collection
            If (Me.m_Columns Is Nothing) Then
                Me.m_Columns = New ComCollection()
                Dim dc As System.Data.DataColumn
                For Each dc In Me.DataTable.Columns
                    Me.m_Columns.Add(New ComDataColumn(dc))
                Next
            End If
            Return Me.m_Columns
        End Get
    End Property

    Public Function NewColumn() As ComDataColumn
        ' Columns.Add with no arguments names the column from a counter, such as Column1, and
        ' gives it the type String.
        Dim ncol As New ComDataColumn(Me.DataTable.Columns.Add())
        If (Not Me.m_Columns Is Nothing) Then
            Me.m_Columns.Add(ncol)
        End If
        Return ncol
    End Function

    Public Sub AddColumn(ByVal col As ComDataColumn)
        ' The table is changed first, so when Add throws, e.g. for a duplicate name or a column
        ' owned by another table, the cache is left untouched.
        Me.DataTable.Columns.Add(col.DataColumn)
        If (Not Me.m_Columns Is Nothing) Then
            Me.m_Columns.Add(col)
        End If
    End Sub

    Public Sub RemoveColumn(ByVal col As ComDataColumn)
        Me.DataTable.Columns.Remove(col.DataColumn)
        If (Not Me.m_Columns Is Nothing) Then
            ' ArrayList.Remove matches by Equals, which here means the same reference. The cache
            ' entry is removed only when col is the exact wrapper instance stored there.
            Me.m_Columns.Remove(col)
        End If
    End Sub

    Public Function NewRow() As ComDataRow
        ' Rows.Add with no values creates a row filled with column defaults, attaches it in the
        ' Added state and returns it.
        Dim nrow As New ComDataRow(Me.DataTable.Rows.Add())
        If (Not Me.m_Rows Is Nothing) Then
            Me.m_Rows.Add(nrow)
        End If
        Return nrow
    End Function

    Public Sub AddRow(ByVal row As ComDataRow)
        ' The row must come from this table and not be attached yet, otherwise Rows.Add throws
        ' before the cache is touched.
        Me.DataTable.Rows.Add(row.DataRow)
        If (Not Me.m_Rows Is Nothing) Then
            Me.m_Rows.Add(row)
        End If
    End Sub

    Public Sub RemoveRow(ByVal row As ComDataRow)
        ' Rows.Remove takes the row out of the table at once rather than marking it Deleted.
        Me.DataTable.Rows.Remove(row.DataRow)
        If (Not Me.m_Rows Is Nothing) Then
            Me.m_Rows.Remove(row)
        End If
    End Sub

#Region "IDisposable Support"
    ' To detect redundant calls
    Private disposedValue As Boolean

    ''' <summary>
    ''' Only sets the flag, and the table and both caches stay as they are.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable
    ' pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "COM GUIDs"
    Public Const ClassId As String = "38487d5c-2471-479c-9abe-beffe21e677d"
    Public Const InterfaceId As String = "846e0689-04dd-42c8-989b-86e4df2edaa7"
    Public Const EventsId As String = "5facf714-1a61-48eb-a7a8-9ad519e421f2"
#End Region

End Class

#End Region
