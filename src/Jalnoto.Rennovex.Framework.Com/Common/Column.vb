' Exposes a framework column to COM. Every property reads or writes the wrapped framework column
' directly, so the wrapper holds no column data of its own, and two wrappers of the same framework
' column always show the same values. ColumnCollection pairs wrappers with framework columns by
' comparing Object by reference, which works because m_Object is only set in the constructors.
' Dispose only sets a flag and no member checks it, so properties still work afterwards.
Imports System.Runtime.InteropServices

Namespace Common
    <ComClass("0588d1ea-bab5-440b-ad9d-f691d1f63136", _
              "df421b93-98fe-435f-bc1b-4b84610602da", _
              "447ca000-8fb3-4e78-8615-aec291980dde")> _
    Public NotInheritable Class Column
        Implements IDisposable

        ''' <summary>
        ''' Set only by the constructors. The Friend constructor does not check for Nothing, so a
        ''' wrapper built on Nothing throws NullReferenceException on its first property access.
        ''' </summary>
        Private m_Object As Jalnoto.Rennovex.Framework.Common.Column
        Private m_ObjectCreated As Boolean

        ''' <summary>
        ''' The public parameterless constructor lets COM clients create a column directly, backed
        ''' by a new framework column.
        ''' </summary>
        Public Sub New()
            m_Object = New Jalnoto.Rennovex.Framework.Common.Column
            m_ObjectCreated = True
        End Sub

        ''' <summary>
        ''' Wraps an existing framework column; Friend keeps it hidden from COM.
        ''' </summary>
        Friend Sub New(ByVal [object] As Jalnoto.Rennovex.Framework.Common.Column)
            m_Object = [object]
            m_ObjectCreated = True
        End Sub

        ''' <summary>
        ''' ColumnCollection passes this to the framework collection in Add, Insert, Remove,
        ''' Contains and IndexOf, and compares it by reference in LookupEntry.
        ''' </summary>
        Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.Column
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

        Public Property RennovexId() As String
            <DebuggerStepThrough()> Get
                Return m_Object.RennovexId
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As String)
                m_Object.RennovexId = Value
            End Set
        End Property

        ''' <summary>
        ''' The COM enum has the framework enum's members in the same order, so the values convert
        ''' one to one.
        ''' </summary>
        Public Property Type() As GlobalDeclarations.ColumnType
            <DebuggerStepThrough()> Get
                Return m_Object.Type
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As GlobalDeclarations.ColumnType)
                m_Object.Type = Value
            End Set
        End Property

        ''' <summary>
        ''' No range check is made here. Any value, including a negative one, goes to the framework
        ''' column as is.
        ''' </summary>
        Public Property Length() As Integer
            <DebuggerStepThrough()> Get
                Return m_Object.Length
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Integer)
                m_Object.Length = Value
            End Set
        End Property

        Public Property AllowNull() As Boolean
            <DebuggerStepThrough()> Get
                Return m_Object.AllowNull
            End Get
            <DebuggerStepThrough()> Set(ByVal Value As Boolean)
                m_Object.AllowNull = Value
            End Set
        End Property

        Protected Sub Dispose(ByVal disposing As Boolean)
            ' The framework column is not disposable; the wrapper is only marked.
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Private disposedValue As Boolean
    End Class
End Namespace
