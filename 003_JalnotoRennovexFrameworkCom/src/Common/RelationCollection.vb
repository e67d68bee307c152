Imports System.Runtime.InteropServices

Namespace Common
    ''' <summary>
    ''' The three ComClass GUIDs are the class, interface and event identifiers registered for COM
    ''' clients, and Guid repeats the class identifier. Changing any of them breaks clients bound to
    ''' the old values.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.None), _
     Guid("00c51e6f-43c4-43cc-8f7c-dfa520e473ab"), _
     ComClass("00c51e6f-43c4-43cc-8f7c-dfa520e473ab", _
              "06db7307-f529-4f7d-88e8-fab54346c088", _
              "e02b73ab-6db3-445f-98b3-126e053c5bff")> _
    Public NotInheritable Class RelationCollection
        Implements IDisposable

        Private m_List As List(Of Relation)
        Private m_Collection As Jalnoto.Rennovex.Framework.Common.RelationCollection

        ''' <summary>
        ''' Private so COM clients cannot create an instance; they only receive one built by this
        ''' assembly.
        ''' </summary>
        Private Sub New()
            ' class cannot be constructed without a pre-existing object
        End Sub

        ''' <summary>
        ''' Wraps an existing framework collection; Friend keeps it hidden from COM.
        ''' </summary>
        Friend Sub New(ByVal col As Jalnoto.Rennovex.Framework.Common.RelationCollection)
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.RelationCollection
            Get
                Return Nothing
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Sub Add(ByVal item As Relation)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub AddRange(ByVal items() As Relation)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub Clear()
        End Sub

        <DebuggerStepThrough()> _
        Public Function Contains(ByVal item As Relation) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Sub CopyTo(ByVal array() As Relation, ByVal arrayIndex As Integer)
        End Sub

        Public ReadOnly Property Count() As Integer
            <DebuggerStepThrough()> Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean
            <DebuggerStepThrough()> Get
                Return True
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Function Remove(ByVal item As Relation) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Function GetEnumerator() As Relation()
            Return Nothing
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOf(ByVal item As Relation) As Integer
            Return 0
        End Function

        <DebuggerStepThrough()> _
        Public Sub Insert(ByVal index As Integer, ByVal item As Relation)
        End Sub

        Default Public Property Item(ByVal index As Integer) As Relation
            <DebuggerStepThrough()> Get
                Return Nothing
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Relation)
            End Set
        End Property

        <DebuggerStepThrough()> _
        Public Sub RemoveAt(ByVal index As Integer)
        End Sub

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.Relation) As Relation
            Return Nothing
        End Function

        ''' <summary>
        ''' Friend overload taking the framework type, so COM never sees it and it does not clash
        ''' with the public Add taking the wrapper.
        ''' </summary>
        Friend Function Add(ByVal entry As Jalnoto.Rennovex.Framework.Common.Relation) As Relation
            Return Nothing
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private disposedValue As Boolean

    End Class

End Namespace
