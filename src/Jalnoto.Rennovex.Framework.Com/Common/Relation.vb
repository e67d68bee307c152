Imports System.Runtime.InteropServices

Namespace Common
    ''' <summary>
    ''' The three ComClass GUIDs are the class, interface and event identifiers registered for COM
    ''' clients. Changing any of them breaks clients bound to the old values.
    ''' </summary>
    <ComClass("f4c08e4c-cb85-424e-a587-2bf9da3f09c4", _
              "fe83f4f7-820f-42c0-ab24-bb291179ecba", _
              "cda5599e-fc69-4509-819a-3bf3fa8d68e2")> _
    Public NotInheritable Class Relation
        Implements IDisposable

        Private m_Object As Jalnoto.Rennovex.Framework.Common.Relation
        Private m_ObjectCreated As Boolean

        ''' <summary>
        ''' The public parameterless constructor lets COM clients create a relation directly, backed
        ''' by a new framework relation.
        ''' </summary>
        Public Sub New()
            m_Object = New Jalnoto.Rennovex.Framework.Common.Relation
            m_ObjectCreated = True
        End Sub

        ''' <summary>
        ''' Wraps an existing framework relation; Friend keeps it hidden from COM.
        ''' </summary>
        Friend Sub New(ByVal [object] As Jalnoto.Rennovex.Framework.Common.Relation)
            m_Object = [object]
            m_ObjectCreated = True
        End Sub

        ''' <summary>
        ''' Friend, so the wrapped framework relation is reachable inside this assembly but not
        ''' from COM.
        ''' </summary>
        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.Relation
            Get
                Return m_Object
            End Get
        End Property

        Public Property Name() As String
            <DebuggerStepThrough()> Get
                Return m_Object.Name
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As String)
                m_Object.Name = Value
            End Set
        End Property

        ''' <summary>
        ''' The parent (referenced) table, in a new wrapper on each read.
        ''' </summary>
        Public Property ParentTable() As Table
            <DebuggerStepThrough()> Get
                If m_Object.ParentTable Is Nothing Then
                    Return Nothing
                End If
                Return New Table(m_Object.ParentTable)
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Table)
                m_Object.ParentTable = If(Value Is Nothing, Nothing, Value.Object)
            End Set
        End Property

        ''' <summary>
        ''' The child (referring) table, in a new wrapper on each read.
        ''' </summary>
        Public Property ChildTable() As Table
            <DebuggerStepThrough()> Get
                If m_Object.ChildTable Is Nothing Then
                    Return Nothing
                End If
                Return New Table(m_Object.ChildTable)
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Table)
                m_Object.ChildTable = If(Value Is Nothing, Nothing, Value.Object)
            End Set
        End Property

        ''' <summary>
        ''' Decides whether the child rows are stored one parent at a time or in bulk (see
        ''' IStorage.StoreData).
        ''' </summary>
        Public Property DependencyParent() As Boolean
            <DebuggerStepThrough()> Get
                Return m_Object.DependencyParent
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Boolean)
                m_Object.DependencyParent = Value
            End Set
        End Property

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' The framework relation is not disposable; the wrapper is only marked.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean
    End Class
End Namespace
