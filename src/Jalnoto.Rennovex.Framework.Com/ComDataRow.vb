' Exposes a System.Data.DataRow to COM, forwarding reads and writes of field values by position or
' by column name to the wrapped row. ComDataTable creates one wrapper per row through the Friend
' constructor, for its Rows cache and for NewRow.
#Region "Public ComDataRow"

<Microsoft.VisualBasic.ComClass(ComDataRow.ClassId, ComDataRow.InterfaceId, ComDataRow.EventsId)> _
Public NotInheritable Class ComDataRow
    Implements System.IDisposable

    ''' <summary>
    ''' Leaves the row Nothing, so every value member throws until the Friend DataRow property is
    ''' set.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub New(ByVal dr As System.Data.DataRow)
        MyBase.New()
        Me.DataRow = dr
    End Sub

    Private m_DataRow As System.Data.DataRow

    Friend Property DataRow() As System.Data.DataRow
        Get
            Return Me.m_DataRow
        End Get
        Set(ByVal Value As System.Data.DataRow)
            Me.m_DataRow = Value
        End Set
    End Property

    ''' <summary>
    ''' ItemArray builds a fresh array of all field values on each call, so the count equals the
    ''' table's column count but costs a full copy.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return Me.DataRow.ItemArray.Length
        End Get
    End Property

    ''' <summary>
    ''' Converts the DataRow's state into the framework's RowState enumeration by numeric value.
    ''' </summary>
    Public ReadOnly Property RowState() As GlobalDeclarations.RowState
        Get
            Return CType(Me.DataRow.RowState, GlobalDeclarations.RowState)
        End Get
    End Property

    Public Function GetItem(ByVal index As Integer) As Object
        Return Me.DataRow.Item(index)
    End Function

    ''' <summary>
    ''' Writing through DataRow.Item checks the column type and the read-only setting, and it marks
    ''' an unchanged row as Modified.
    ''' </summary>
    Public Sub SetItem(ByVal index As Integer, ByVal value As Object)
        Me.DataRow.Item(index) = value
    End Sub

    ''' <summary>
    ''' An unknown column name throws ArgumentException, and a deleted row throws on any read.
    ''' </summary>
    Public Function GetItemByName(ByVal colName As String) As Object
        Return Me.DataRow.Item(colName)
    End Function

    Public Sub SetItemByName(ByVal colName As String, ByVal value As Object)
        Me.DataRow.Item(colName) = value
    End Sub

    Friend Shared Function FromNetToCom(ByVal obj As System.Object) As Object
        Return CType(obj, System.Data.DataRow)
    End Function

    ''' <summary>
    ''' Does the same cast as FromNetToCom, so the argument comes back as a DataRow and not as a
    ''' ComDataRow.
    ''' </summary>
    Friend Shared Function FromComToNet(ByVal obj As System.Object) As Object
        Return CType(obj, System.Data.DataRow)
    End Function


    ' To detect redundant calls
    Private disposedValue As Boolean

    '<summary>
    'Disposes the row. Use BEFORE object release.
    '</summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Only sets the flag, and the wrapped row stays in its table.
        Me.disposedValue = True
    End Sub

    '<summary>
    'This code added by Visual Basic to correctly implement the disposable
    'pattern.
    '</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region "COM GUIDs"
    Public Const ClassId As String = "4906b796-2da1-4fc2-aa0d-780f27d21738"
    Public Const InterfaceId As String = "30f33428-b9be-470b-b09b-43e7376dad5a"
    Public Const EventsId As String = "e40f2423-6e8c-4294-83bf-312742b0d0c2"
#End Region

End Class

#End Region
