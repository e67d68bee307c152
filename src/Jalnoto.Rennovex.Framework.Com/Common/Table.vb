' Wraps one framework table for COM clients and passes each property straight to the framework
' object. The public constructor gives the wrapper a new framework table of its own. Collection
' wrappers use the Friend constructor to wrap a table they already hold. The columns wrapper is
' built on first use and reused, so its wrapper cache lives as long as this table wrapper, and
' Dispose releases it.
Imports System.Runtime.InteropServices

Namespace Common
    <ComClass("0ac5fede-6121-45ae-b68b-b06a182a85b7", _
              "5c18b3d8-4147-49d2-be82-31928ed052a8", _
              "0ca9e01e-7c5d-48c3-8052-2daf41382cb2")> _
    Public NotInheritable Class Table
        Implements IDisposable

        ''' <summary>
        ''' Every property reads and writes through this object, and the wrapper keeps no copy of
        ''' the table's values.
        ''' </summary>
        Private m_Object As Jalnoto.Rennovex.Framework.Common.Table
        Private m_Columns As ColumnCollection
        Private m_ObjectCreated As Boolean

        Public Sub New()
            ' The parameterless public constructor lets COM clients create a table, backed by its
            ' own new framework table.
            m_Object = New Jalnoto.Rennovex.Framework.Common.Table
            m_ObjectCreated = True
        End Sub

        Friend Sub New(ByVal [object] As Jalnoto.Rennovex.Framework.Common.Table)
            ' Wraps an existing framework table, so changes made through this wrapper show in
            ' whatever framework collection holds that table.
            m_Object = [object]
            m_ObjectCreated = True
        End Sub

        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.Table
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

        Public Property FriendlyName() As String
            <DebuggerStepThrough()> Get
                Return m_Object.FriendlyName
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As String)
                m_Object.FriendlyName = Value
            End Set
        End Property
        Public Property RowCount() As Integer
            <DebuggerStepThrough()> Get
                Return m_Object.RowCount
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Integer)
                ' Written through as given, so any range check on the value is left to the
                ' framework table.
                m_Object.RowCount = Value
            End Set
        End Property

        Public Property RennovexId() As String
            <DebuggerStepThrough()> Get
                Return m_Object.RennovexId
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As String)
                m_Object.RennovexId = Value
            End Set
        End Property

        Public ReadOnly Property Columns() As ColumnCollection
            <DebuggerStepThrough()> Get
                ' Built on first use and kept, like the collections of the Archive wrapper.
                If m_Columns Is Nothing Then
                    m_Columns = New ColumnCollection(m_Object.Columns)
                End If
                ' Repeated reads return the same ColumnCollection, so its cached column wrappers
                ' keep their identity between calls.
                Return m_Columns
            End Get
        End Property

        Public ReadOnly Property IsValid() As Boolean
            <DebuggerStepThrough()> Get
                ' Both validation members are computed by the framework table, and this wrapper
                ' adds no rules of its own.
                Return m_Object.IsValid
            End Get
        End Property

        Public ReadOnly Property ValidationErrors() As String()
            <DebuggerStepThrough()> Get
                Return m_Object.ValidationErrors
            End Get
        End Property

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' The framework table is not disposable; only the columns wrapper is released.
            If Not disposedValue AndAlso disposing AndAlso m_Columns IsNot Nothing Then
                m_Columns.Dispose()
                ' Cleared so that a later Columns read builds a fresh wrapper rather than
                ' returning the disposed one.
                m_Columns = Nothing
            End If
            ' Marked even when nothing was released, so later calls skip the release.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean
    End Class
End Namespace
