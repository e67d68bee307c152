Imports System.Runtime.InteropServices

Namespace Common
    ''' <summary>
    ''' The three ComClass GUIDs are the class, interface and event identifiers registered for COM
    ''' clients, and Guid repeats the class identifier. Changing any of them breaks clients bound to
    ''' the old values.
    ''' </summary>
    <ClassInterface(ClassInterfaceType.None), _
     Guid("a8b90447-86a5-4935-8b8c-7a5c6b4d969b"), _
     ComClass("a8b90447-86a5-4935-8b8c-7a5c6b4d969b", _
              "42a4a034-f764-41c3-98c7-dc3b4bdf9cff", _
              "338c69bc-ef03-4205-8d70-29fb6897aac7")> _
    Public NotInheritable Class TableCollection
        Implements IDisposable

        Private m_List As List(Of Table)
        Private m_Collection As Jalnoto.Rennovex.Framework.Common.TableCollection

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
        Friend Sub New(ByVal col As Jalnoto.Rennovex.Framework.Common.TableCollection)
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.TableCollection
            Get
                Return Nothing
            End Get
        End Property

        <DebuggerStepThrough()> _
        Public Sub Add(ByVal item As Table)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub AddRange(ByVal items() As Table)
        End Sub

        <DebuggerStepThrough()> _
        Public Sub Clear()
        End Sub

        <DebuggerStepThrough()> _
        Public Function Contains(ByVal item As Table) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Function ContainsKey(ByVal key As String) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Sub CopyTo(ByVal array() As Table, ByVal arrayIndex As Integer)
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
        Public Function Remove(ByVal item As Table) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Function RemoveByKey(ByVal key As String) As Boolean
            Return True
        End Function

        <DebuggerStepThrough()> _
        Public Function GetEnumerator() As Table()
            Return Nothing
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOf(ByVal item As Table) As Integer
            Return 0
        End Function

        <DebuggerStepThrough()> _
        Public Function IndexOfKey(ByVal key As String) As Integer
            Return 0
        End Function

        <DebuggerStepThrough()> _
        Public Sub Insert(ByVal index As Integer, ByVal item As Table)
        End Sub

        Default Public Property Item(ByVal index As Integer) As Table
            <DebuggerStepThrough()> Get
                Return Nothing
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Table)
            End Set
        End Property

        ''' <summary>
        ''' Keyed access is a separate named property, so Item stays the default member, indexed by
        ''' position.
        ''' </summary>
        Public Property ItemByKey(ByVal key As String) As Table
            <DebuggerStepThrough()> Get
                Return Nothing
            End Get
            <DebuggerStepThrough()> Set(ByVal value As Table)
            End Set
        End Property

        <DebuggerStepThrough()> _
        Public Sub RemoveAt(ByVal index As Integer)
        End Sub

        Private Function LookupEntry(ByVal entry As Jalnoto.Rennovex.Framework.Common.Table) As Table
            Return Nothing
        End Function

        ''' <summary>
        ''' Friend overload taking the framework type, so COM never sees it and it does not clash
        ''' with the public Add taking the wrapper.
        ''' </summary>
        Friend Function Add(ByVal entry As Jalnoto.Rennovex.Framework.Common.Table) As Table
            Return Nothing
        End Function

        Protected Sub Dispose(ByVal disposing As Boolean)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private disposedValue As Boolean

    End Class

End Namespace
