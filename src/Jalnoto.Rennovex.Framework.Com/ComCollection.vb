#Region "Public class ComCollection"
'DESCRIPTION:
'ComCollection is a secure wrapping class which translates all
'instances (not values!) of underlying collections to the type
'which could be used widely in COM, so the actual type of the data
'will not be changed but the side-effects will appear. 
'
'SAFETY REASONS:
'If require to add some items to the collection or update or change some items 
'inside the collection or remove items from collection, don't expose the ComCollection
'object to Your client. Use the original collection object for making changes. 
'This operation is not restricted for operations with collection items. It is possible
'to change the items which are held witin the collection (read-only or restricted 
'access collections) and these changes will be reflected immediatly inside the collection.
'
'COMMENTS:
'The idea of wrapping collections to the safe state is being touched with performance and 
'low speed of process, so the cases of returning the collections to Your client should 
'be reviewed carefully and should return the collection wrapper only if it is the last 
'and most suiteable way of giving access to Your collection. 
'Use carefully. Use Enumerator for best performance.

<Microsoft.VisualBasic.ComClass(ComCollection.ClassId, ComCollection.InterfaceId, ComCollection.EventsId)> _
Public NotInheritable Class ComCollection
    Implements System.IDisposable

    Public Sub New()
        Me.m_List = New ArrayList()
    End Sub

    Private m_List As ArrayList

    ' To detect redundant calls
    Private disposedValue As Boolean

#Region "List implementation"

    '<summary>
    'Provides access to count of child items of the collection or group
    '</summary>
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.m_List.Count
        End Get
    End Property


    '<summary>
    'Returns value TRUE if the collection is read-only
    '</summary>
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            ' Always reports read-only to clients. Adding, inserting and removing are Friend,
            ' so only this assembly can change the membership.
            Return True
        End Get
    End Property

    '<summary>
    'Provides access to an item identified by it's index. Default class member,
    'hidden from COM clients.
    '</summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Default Public Property Item(ByVal index As Integer) As Object
        Get
            ' Hidden from COM, so COM clients use GetItem instead. An index outside 0 to Count
            ' - 1 throws ArgumentOutOfRangeException.
            Return Me.m_List.Item(index)
        End Get
        Set(ByVal Value As Object)
            Me.m_List.Item(index) = Value
        End Set
    End Property

    '<summary>
    'Copies the complete element to the one-dimensional array, where array is destination
    '(the array should contain variant elements only!). Null values are allowed (as part of 
    'variant array)
    '</summary>
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer)
        ' Always copies every item, starting at position 0, into the array beginning at index,
        ' so the array needs at least index + Count slots. With 3 items and index 2, slots 2
        ' to 4 are filled; a shorter array makes ArrayList.CopyTo throw.
        Me.m_List.CopyTo(0, array, index, Me.Count)
    End Sub

    '<summary>
    'Returns the enumerator for the underlying list contents. 
    '</summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator
        Return Me.m_List.GetEnumerator
    End Function

    Friend Function Add(ByVal value As Object) As Integer
        Try
            Return Me.m_List.Add(value)
        Catch
            Throw
        End Try
    End Function

    Friend Sub Clear()
        Me.m_List.Clear()
    End Sub

    '<summary>
    'Returns a boolean flag whether the specified object type exists in collection
    '</summary>
    Public Function Contains(ByVal value As Object) As Boolean
        ' Compares using each item's Equals, so wrapper objects are found only when the same
        ' instance is passed.
        Return Me.m_List.Contains(value)
    End Function

    '<summary>
    'Returns a sequence number (starts with 0) of value equal item in collection
    '</summary>
    Public Function IndexOf(ByVal value As Object) As Integer
        ' Returns -1 when no item is equal to value.
        Return Me.m_List.IndexOf(value)
    End Function

    Friend Sub Insert(ByVal index As Integer, ByVal value As Object)
        Me.m_List.Insert(index, value)
    End Sub

    '<summary>
    'Provides a method (for legacy and non-NET clients) to get an item identified 
    'by it's index. 
    '</summary>
    Public Overloads Function GetItem(ByVal index As Integer) As Object
        Return Me.m_List.Item(index)
    End Function

    Friend Sub Remove(ByVal value As Object)
        Me.m_List.Remove(value)
    End Sub

    Friend Sub RemoveAt(ByVal index As Integer)
        Me.m_List.RemoveAt(index)
    End Sub

#End Region

#Region "IDisposable Support"

    '<summary>
    'Removes all objects and correctly verifies the objects used by COM simple
    'interface. It is because the reason that we cannot get the rights to touch 
    'the object bound to COM pointer or through COM interface, so we can release
    'the object only using the Marshal class.
    '</summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' The release runs only on the first call, because disposedValue is set afterwards.
        ' The disposing argument is not checked.
        If Not Me.disposedValue Then
            If (Not Me.m_List Is Nothing) Then
                Dim i As Integer
                ' Walks from the last index down so that RemoveAt(i) never shifts an item not
                ' yet visited. With 3 items, i takes the values 2, 1 and 0. Each item goes to
                ' ReleaseComControl before it is removed.
                For i = Me.m_List.Count - 1 To 0 Step -1
                    Uc.ControlManagerModule.ReleaseComControl(Me.m_List.Item(i))
                    Me.m_List.RemoveAt(i)
                Next
            End If
        End If


        Me.disposedValue = True
    End Sub

    '<summary>
    'This code added by Visual Basic to correctly implement the disposable
    'pattern.
    '</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "COM GUIDs"
    ''' <summary>
    ''' These must match the Guid attribute above and must stay fixed, because registered COM
    ''' clients bind to these values.
    ''' </summary>
    Public Const ClassId As String = "4dd736db-ddb2-45d6-a121-65c4cd5e7bae"
    Public Const InterfaceId As String = "2a7e23f3-46f2-4ae5-ae55-05bd5bd92cea"
    Public Const EventsId As String = "d954e778-3fdf-418e-bd5c-91abcd35d60b"
#End Region

End Class

#End Region
