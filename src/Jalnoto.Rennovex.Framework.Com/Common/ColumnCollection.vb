' Presents a framework column collection to COM as a list of Column wrappers. Membership, order,
' Count and indexes all come from the framework collection. m_List only caches wrappers, so
' reading the same framework column twice returns the same Column object. Changes pass item.Object
' to the framework collection and record the wrapper, and reads go through LookupEntry, which
' finds the cached wrapper or creates one. GetEnumerator returns an array snapshot, so later
' changes do not alter an array already returned.
Imports System.Runtime.InteropServices

Namespace Common
    <ComClass("6d91195e-4f95-41a7-a26b-9961b91a3c17", _
              "834421e0-da48-4da6-92cf-2ef54689481d", _
              "c22a41af-de95-4c80-9972-22ae543c2a43")> _
    Public NotInheritable Class ColumnCollection
        Implements IDisposable

        Private m_List As List(Of Column)
        Private m_Collection As Jalnoto.Rennovex.Framework.Common.ColumnCollection

        Private Sub New()
            ' class cannot be constructed without a pre-existing object
        End Sub

        Friend Sub New(ByVal collection As Jalnoto.Rennovex.Framework.Common.ColumnCollection)
            ' m_List caches one wrapper per framework column; the framework collection stays the
            ' authority for membership and order.
            m_Collection = collection
            m_List = New List(Of Column)
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.ColumnCollection
            Get
                Return m_Collection
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Sub Add(ByVal item As Column)
            ' The framework collection is changed first, so if it throws, the cache stays
            ' untouched.
            m_Collection.Add(item.Object)
            m_List.Add(item)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub AddRange(ByVal items() As Column)
            ' Items are added one at a time. If one fails, for example a Nothing element, the
            ' earlier items stay added.
            For Each item As Column In items
                Add(item)
            Next
        End Sub

        <DebuggerStepThrough()> _
        Public Sub Clear()
            m_Collection.Clear()
            m_List.Clear()
        End Sub

        <DebuggerStepThrough()> _
        Public Function Contains(ByVal item As Column) As Boolean
            Return m_Collection.Contains(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Sub CopyTo(ByVal array() As Column, ByVal arrayIndex As Integer)
            ' The snapshot has Count elements, so the array needs room from arrayIndex onward. For
            ' example, Count 3 and arrayIndex 2 need a length of at least 5.
            GetEnumerator().CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer
            <DebuggerStepThrough()> Get
                Return m_Collection.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            <DebuggerStepThrough()> Get
                Return CType(m_Collection, ICollection(Of Jalnoto.Rennovex.Framework.Common.Column)).IsReadOnly
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Function Remove(ByVal item As Column) As Boolean
            ' The result comes from the framework collection alone. List.Remove returns False for
            ' a wrapper that is not cached, and that result is ignored.
            m_List.Remove(item)
            Return m_Collection.Remove(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Function GetEnumerator() As Column()
            Dim result As New List(Of Column)
            For Each entry As Jalnoto.Rennovex.Framework.Common.Column In m_Collection
                result.Add(LookupEntry(entry))
            Next
            Return result.ToArray()
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOf(ByVal item As Column) As Integer
            Return m_Collection.IndexOf(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Sub Insert(ByVal index As Integer, ByVal item As Column)
            m_Collection.Insert(index, item.Object)
            ' The wrapper is appended rather than inserted at index, because the cache is only
            ' searched by reference and its order does not matter.
            m_List.Add(item)
        End Sub

        Default Public Property Item(ByVal index As Integer) As Column
            <DebuggerStepThrough()> Get
                Return LookupEntry(m_Collection(index))
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Column)
                m_Collection(index) = value.Object
                ' The wrapper of the replaced column stays cached until Clear or Dispose.
                m_List.Add(value)
            End Set
        End Property

        <DebuggerStepThrough()> _
        Public Sub RemoveAt(ByVal index As Integer)
            ' The wrapper is looked up before the removal, because afterwards index refers to the
            ' following column.
            m_List.Remove(LookupEntry(m_Collection(index)))
            m_Collection.RemoveAt(index)
        End Sub

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.Column) As Column
            ' The cached wrapper of the framework column; a column added to the framework
            ' collection directly gets its wrapper here.
            For Each item As Column In m_List
                ' A linear scan, so each lookup costs time in proportion to the number of cached
                ' wrappers.
                If item.Object Is entry Then
                    Return item
                End If
            Next
            Dim wrapper As New Column(entry)
            m_List.Add(wrapper)
            Return wrapper
        End Function

        ''' <summary>
        ''' Used inside the assembly for framework columns. It returns the cached wrapper if the
        ''' column was wrapped before, otherwise a new one.
        ''' </summary>
        Friend Function Add(ByVal entry As Jalnoto.Rennovex.Framework.Common.Column) As Column
            m_Collection.Add(entry)
            Return LookupEntry(entry)
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' Releases the wrappers; the framework columns stay in their table.
            If Not disposedValue AndAlso disposing Then
                For Each item As Column In m_List
                    ' Column.Dispose only sets its flag, so wrappers already handed to COM clients
                    ' keep working on their framework columns.
                    item.Dispose()
                Next
                m_List.Clear()
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean

    End Class

End Namespace
