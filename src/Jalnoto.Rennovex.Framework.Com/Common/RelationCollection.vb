' Exposes a framework relation collection to COM clients as a list of Relation wrappers. The
' framework collection holds membership, order and count. m_List only caches wrappers, so that
' each framework relation maps to one wrapper object, which LookupEntry finds by reference. Reads
' such as Item and GetEnumerator walk the framework collection and fetch or create wrappers on
' demand. Writes change the framework collection first and then the cache, and Dispose releases
' the wrappers still cached.
Imports System.Runtime.InteropServices

Namespace Common
    <ComClass("00c51e6f-43c4-43cc-8f7c-dfa520e473ab", _
              "06db7307-f529-4f7d-88e8-fab54346c088", _
              "e02b73ab-6db3-445f-98b3-126e053c5bff")> _
    Public NotInheritable Class RelationCollection
        Implements IDisposable

        ''' <summary>
        ''' Wrappers handed out so far, searched by reference, in no particular order; it can also
        ''' hold wrappers that LookupEntry made for relations added to the framework collection from
        ''' elsewhere.
        ''' </summary>
        Private m_List As List(Of Relation)
        Private m_Collection As Jalnoto.Rennovex.Framework.Common.RelationCollection

        Private Sub New()
            ' class cannot be constructed without a pre-existing object
        End Sub

        Friend Sub New(ByVal collection As Jalnoto.Rennovex.Framework.Common.RelationCollection)
            ' m_List caches one wrapper per framework relation; the framework collection stays the
            ' authority for membership and order.
            m_Collection = collection
            m_List = New List(Of Relation)
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.RelationCollection
            Get
                Return m_Collection
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Sub Add(ByVal item As Relation)
            ' The framework collection is changed first, so if it rejects the item the cache is
            ' left untouched.
            m_Collection.Add(item.Object)
            m_List.Add(item)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub AddRange(ByVal items() As Relation)
            ' Each item goes through Add one at a time, so a failure part-way leaves the earlier
            ' items added, and a Nothing array fails at the For Each.
            For Each item As Relation In items
                Add(item)
            Next
        End Sub

        <DebuggerStepThrough()> _
        Public Sub Clear()
            ' Cached wrappers are dropped here without being disposed, since Dispose only reaches
            ' wrappers still in m_List.
            m_Collection.Clear()
            m_List.Clear()
        End Sub

        <DebuggerStepThrough()> _
        Public Function Contains(ByVal item As Relation) As Boolean
            ' Framework objects are compared, so any wrapper of the same framework relation counts
            ' as contained.
            Return m_Collection.Contains(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Sub CopyTo(ByVal array() As Relation, ByVal arrayIndex As Integer)
            ' Copies a fresh snapshot array, and Array.CopyTo throws when the target has too
            ' little room from arrayIndex.
            GetEnumerator().CopyTo(array, arrayIndex)
        End Sub

        Public ReadOnly Property Count() As Integer
            <DebuggerStepThrough()> Get
                ' Counted from the framework collection, so relations added to it directly are
                ' included even before they have wrappers.
                Return m_Collection.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            <DebuggerStepThrough()> Get
                Return CType(m_Collection, ICollection(Of Jalnoto.Rennovex.Framework.Common.Relation)).IsReadOnly
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Function Remove(ByVal item As Relation) As Boolean
            ' The wrapper leaves the cache whatever the framework removal returns, and the result
            ' is the framework collection's answer.
            m_List.Remove(item)
            Return m_Collection.Remove(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Function GetEnumerator() As Relation()
            ' Returns an array snapshot in framework order, not a live enumerator, so later
            ' changes do not show in it; each relation is wrapped on first sight.
            Dim result As New List(Of Relation)
            For Each entry As Jalnoto.Rennovex.Framework.Common.Relation In m_Collection
                result.Add(LookupEntry(entry))
            Next
            Return result.ToArray()
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOf(ByVal item As Relation) As Integer
            ' The position is looked up by framework object, so it matches the index used by Item.
            Return m_Collection.IndexOf(item.Object)
        End Function

        <DebuggerStepThrough()> _
        Public Sub Insert(ByVal index As Integer, ByVal item As Relation)
            m_Collection.Insert(index, item.Object)
            ' Only the framework collection cares about the index; m_List is unordered and just
            ' needs the wrapper cached for LookupEntry.
            m_List.Add(item)
        End Sub

        Default Public Property Item(ByVal index As Integer) As Relation
            <DebuggerStepThrough()> Get
                ' The framework collection checks the index, and the wrapper comes from the cache,
                ' so repeated reads of one slot return the same object.
                Return LookupEntry(m_Collection(index))
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Relation)
                m_Collection(index) = value.Object
                m_List.Add(value)
            End Set
        End Property

        <DebuggerStepThrough()> _
        Public Sub RemoveAt(ByVal index As Integer)
            ' The wrapper is found while the index still points at this relation, because removing
            ' from the framework first would shift the next relation into that slot.
            m_List.Remove(LookupEntry(m_Collection(index)))
            m_Collection.RemoveAt(index)
        End Sub

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.Relation) As Relation
            ' The cached wrapper of the framework relation; a relation added to the framework
            ' collection directly gets its wrapper here.
            For Each item As Relation In m_List
                ' Matched by reference with Is, not by equality, so two equal framework relations
                ' keep separate wrappers; for example, after Add wraps relation R, every later
                ' lookup of R returns that one wrapper.
                If item.Object Is entry Then
                    Return item
                End If
            Next
            Dim wrapper As New Relation(entry)
            m_List.Add(wrapper)
            Return wrapper
        End Function

        Friend Function Add(ByVal entry As Jalnoto.Rennovex.Framework.Common.Relation) As Relation
            ' Lets Friend code that holds a framework relation add it and get back its wrapper,
            ' matched or created through LookupEntry.
            m_Collection.Add(entry)
            Return LookupEntry(entry)
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' Releases the wrappers; the framework relations stay in their archive.
            If Not disposedValue AndAlso disposing Then
                For Each item As Relation In m_List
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

        ''' <summary>
        ''' Guards Dispose(Boolean) so the cached wrappers are released at most once.
        ''' </summary>
        Private disposedValue As Boolean

    End Class

End Namespace
