' Exposes a framework table collection to COM clients as a list of Table wrappers, looked up by
' position or by key. As in the relation list, the framework collection holds membership and
' order. m_List caches one wrapper per framework table, matched by reference in LookupEntry. Every
' key method starts from the framework collection's Find, where Nothing means no match. A hit is
' turned into a wrapper or an index before the positional members do the work, and Dispose
' releases the wrappers still cached.
Imports System.Runtime.InteropServices

Namespace Common
    <ComClass("a8b90447-86a5-4935-8b8c-7a5c6b4d969b", _
              "42a4a034-f764-41c3-98c7-dc3b4bdf9cff", _
              "338c69bc-ef03-4205-8d70-29fb6897aac7")> _
    Public NotInheritable Class TableCollection
        Implements IDisposable

        ''' <summary>
        ''' Wrappers handed out so far, unordered and searched by reference; it can hold wrappers
        ''' that LookupEntry made for tables added to the framework collection from elsewhere.
        ''' </summary>
        Private m_List As List(Of Table)
        Private m_Collection As Jalnoto.Rennovex.Framework.Common.TableCollection

        Private Sub New()
            ' class cannot be constructed without a pre-existing object
        End Sub

        Friend Sub New(ByVal collection As Jalnoto.Rennovex.Framework.Common.TableCollection)
            ' m_List caches one wrapper per framework table; the framework collection stays the
            ' authority for membership and order.
            m_Collection = collection
            m_List = New List(Of Table)
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.TableCollection
            Get
                Return m_Collection
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Sub Add(ByVal item As Table)
            ' The framework collection is changed first, so a rejected table never reaches the
            ' cache.
            m_Collection.Add(item.Object)
            m_List.Add(item)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub AddRange(ByVal items() As Table)
            ' Tables are added one at a time through Add, so a failure part-way keeps the earlier
            ' ones, and a Nothing array fails at the For Each.
            For Each item As Table In items
                Add(item)
            Next
        End Sub

        <DebuggerStepThrough()> _
        Public Sub Clear()
            m_Collection.Clear()
            ' The wrappers are dropped without being disposed, since Dispose only reaches those
            ' still cached.
            m_List.Clear()
        End Sub

        <DebuggerStepThrough()> _
        Public Function Contains(ByVal item As Table) As Boolean
            ' Compares framework tables, so any wrapper of the same framework table counts as
            ' contained.
            Return m_Collection.Contains(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Function ContainsKey(ByVal key As String) As Boolean
            ' The key is the table name, as the framework collection finds it.
            Return m_Collection.Find(key) IsNot Nothing
        End Function

        <DebuggerStepThrough()> _
        Public Sub CopyTo(ByVal array() As Table, ByVal arrayIndex As Integer)
            ' Copies a fresh snapshot, and Array.CopyTo throws when the target has too little room
            ' from arrayIndex.
            GetEnumerator().CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer
            <DebuggerStepThrough()> Get
                ' Taken from the framework collection, so tables added to it directly are counted
                ' before they have wrappers.
                Return m_Collection.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            <DebuggerStepThrough()> Get
                Return CType(m_Collection, ICollection(Of Jalnoto.Rennovex.Framework.Common.Table)).IsReadOnly
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Function Remove(ByVal item As Table) As Boolean
            ' The wrapper leaves the cache whatever the framework removal returns, and the result
            ' is the framework collection's answer.
            m_List.Remove(item)
            Return m_Collection.Remove(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Function RemoveByKey(ByVal key As String) As Boolean
            Dim entry As Jalnoto.Rennovex.Framework.Common.Table = m_Collection.Find(key)
            If entry Is Nothing Then
                Return False
            End If
            ' The found table is matched to its wrapper, or wrapped, first so that Remove can drop
            ' that wrapper from the cache along with the framework entry.
            Return Remove(LookupEntry(entry))
        End Function

        <DebuggerStepThrough()> _
        Public Function GetEnumerator() As Table()
            ' Builds an array snapshot in framework order, not a live enumerator, wrapping each
            ' table the first time it is seen.
            Dim result As New List(Of Table)
            For Each entry As Jalnoto.Rennovex.Framework.Common.Table In m_Collection
                result.Add(LookupEntry(entry))
            Next
            Return result.ToArray()
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOf(ByVal item As Table) As Integer
            ' Looked up by framework table, so the position matches the one Item uses.
            Return m_Collection.IndexOf(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOfKey(ByVal key As String) As Integer
            ' -1 when no table has that name.
            Return m_Collection.IndexOf(m_Collection.Find(key))
        End Function

        <DebuggerStepThrough()> _
        Public Sub Insert(ByVal index As Integer, ByVal item As Table)
            m_Collection.Insert(index, item.Object)
            ' The index matters only to the framework collection, and the wrapper is cached so
            ' LookupEntry returns it later.
            m_List.Add(item)
        End Sub

        Default Public Property Item(ByVal index As Integer) As Table
            <DebuggerStepThrough()> Get
                ' The framework collection checks the index, and the cached wrapper is returned,
                ' so repeated reads of one slot give the same object.
                Return LookupEntry(m_Collection(index))
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Table)
                m_Collection(index) = value.Object
                m_List.Add(value)
            End Set
        End Property

        Public Property ItemByKey(ByVal key As String) As Table
            <DebuggerStepThrough()> Get
                Dim entry As Jalnoto.Rennovex.Framework.Common.Table = m_Collection.Find(key)
                If entry Is Nothing Then
                    Return Nothing
                End If
                ' An unknown key yields Nothing rather than an exception, while a hit returns the
                ' cached wrapper, so two reads of the same key give the same object.
                Return LookupEntry(entry)
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Table)
                ' Replaces the table of that name, or adds the table when there is none.
                Dim index As Integer = IndexOfKey(key)
                ' For example, a key with no table gives IndexOfKey -1 and the value is appended,
                ' while a key found at position 2 puts the value's framework table in slot 2; the
                ' key only picks the slot, and the value keeps its own Name.
                If index < 0 Then
                    Add(value)
                Else
                    Item(index) = value
                End If
            End Set
        End Property

        <DebuggerStepThrough()> _
        Public Sub RemoveAt(ByVal index As Integer)
            ' The wrapper is looked up while the index still points at this table, because the
            ' framework removal would shift the next table into that slot.
            m_List.Remove(LookupEntry(m_Collection(index)))
            m_Collection.RemoveAt(index)
        End Sub

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.Table) As Table
            ' The cached wrapper of the framework table; a table added to the framework collection
            ' directly gets its wrapper here.
            For Each item As Table In m_List
                ' Matched by reference with Is, so equal but distinct framework tables keep
                ' separate wrappers, and one framework table always gets back the same wrapper.
                If item.Object Is entry Then
                    Return item
                End If
            Next
            Dim wrapper As New Table(entry)
            m_List.Add(wrapper)
            Return wrapper
        End Function

        Friend Function Add(ByVal entry As Jalnoto.Rennovex.Framework.Common.Table) As Table
            ' Lets Friend code add a framework table and receive its wrapper, matched or created
            ' through LookupEntry.
            m_Collection.Add(entry)
            Return LookupEntry(entry)
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' Releases the wrappers; the framework tables stay in their archive.
            If Not disposedValue AndAlso disposing Then
                For Each item As Table In m_List
                    item.Dispose()
                Next
                m_List.Clear()
            End If
            ' Set even when disposing is False, so a later Dispose() call releases nothing.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean

    End Class

End Namespace
