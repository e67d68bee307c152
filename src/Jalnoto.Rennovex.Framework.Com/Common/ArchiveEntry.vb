Namespace Common

''' <summary>
''' The three GUIDs are the class, interface and event IDs that COM clients see. Changing any of
''' them breaks clients already registered against the old values.
''' </summary>
<ComClass("1ba2cb50-5a8f-4330-9bd1-b8c113ea51b4", "e8858511-a798-4df4-8c6d-a3c3347d2248", "8b2e25f6-a9e4-4267-8121-5461116bc0c4")> _
Public NotInheritable Class ArchiveEntry
    Implements IDisposable

#Region " Object implementation "
    'local variable to hold the wrapped framework entry
    Private m_Object As Jalnoto.Rennovex.Framework.Common.ArchiveEntry


    'flag for testing if object has been created
    Private m_ObjectCreated As Boolean


    ''' <summary>
    ''' Lets the Archive wrapper hand the framework entry back to the framework, as GetData,
    ''' GetEntryFile and ValidateDataByEntry do.
    ''' </summary>
    Friend ReadOnly Property [Object]() As Jalnoto.Rennovex.Framework.Common.ArchiveEntry
        Get
            'return the wrapped framework entry
            [Object] = Me.m_Object
        End Get
    End Property

#End Region

#Region " Methods and properties list "

    ''' <summary>
    ''' COM clients can create this class only through this parameterless constructor. The new
    ''' framework entry it makes is owned by this wrapper.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.m_Object = New Jalnoto.Rennovex.Framework.Common.ArchiveEntry
        Me.m_ObjectCreated = True
    End Sub

    ''' <summary>
    ''' Wraps an entry returned by the framework archive. Disposing this wrapper still disposes that
    ''' entry.
    ''' </summary>
    Friend Sub New(ByVal entry As Jalnoto.Rennovex.Framework.Common.ArchiveEntry)
        MyBase.New()
        Me.m_Object = entry
        Me.m_ObjectCreated = True
    End Sub

    'returns the name of this file relative to the root
    Public Property Name() As String
        Get
            Return Me.m_Object.Name
        End Get
        Set(ByVal value As String)
            Me.m_Object.Name = value
        End Set
    End Property

    'friendly (unique) name of the entry
    Public Property FriendlyName() As String
        <DebuggerStepThrough()> Get
            Return Me.m_Object.FriendlyName
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As String)
            Me.m_Object.FriendlyName = Value
        End Set
    End Property

    'size (bytes) of file
    Public Property Size() As Integer
        <DebuggerStepThrough()> Get
            Return Me.m_Object.Size
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As Integer)
            Me.m_Object.Size = Value
        End Set
    End Property

    'type of entry
    Public Property EntryType() As GlobalDeclarations.EntryType
        <DebuggerStepThrough()> Get
            Return Me.m_Object.EntryType
        End Get
        <DebuggerStepThrough()> Set(ByVal Value As GlobalDeclarations.EntryType)
            Me.m_Object.EntryType = Value
        End Set
    End Property

    'determines if this entry is valid or not
    Public ReadOnly Property IsValid() As Boolean
        <DebuggerStepThrough()> Get
            Return Me.m_Object.IsValid
        End Get
    End Property

    'validation errors
    Public ReadOnly Property ValidationErrors() As String()
        <DebuggerStepThrough()> Get
            Return Me.m_Object.ValidationErrors
        End Get
    End Property

#End Region

#Region " IDisposable implementation "

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call disposes the wrapped entry; later calls do nothing.
        If Not Me.disposedValue Then
            If Me.m_ObjectCreated Then
                Me.m_Object.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.

        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
End Namespace
