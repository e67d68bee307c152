Imports Jalnoto.Rennovex.Framework.Common

''' <summary>
''' Friend, so these counters are visible only inside this assembly. All counter state is Shared,
''' giving one set per AppDomain.
''' </summary>
Friend NotInheritable Class RennovexCounters
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Lock object shared across every access to the Shared counter fields below.
    ''' </summary>
    Private Shared m_Lock As New Object()
    Private Shared m_Instance As RennovexCounters

    Private Shared m_PlugInCount As RennovexCounter
    Private Shared m_PlugInAccess As RennovexCounter
    Private Shared m_UICount As RennovexCounter
    Private Shared m_UIAccess As RennovexCounter
    Private Shared m_ExportCount As RennovexCounter
    Private Shared m_ImportCount As RennovexCounter

    Public Shared ReadOnly Property PlugInCount() As RennovexCounter
        Get
        End Get
    End Property

    Public Shared ReadOnly Property PlugInAccess() As RennovexCounter
        Get
        End Get
    End Property

    Public Shared ReadOnly Property UICount() As RennovexCounter
        Get
        End Get
    End Property

    Public Shared ReadOnly Property UIAccess() As RennovexCounter
        Get
        End Get
    End Property

    Public Shared ReadOnly Property ExportCount() As RennovexCounter
        Get
        End Get
    End Property

    Public Shared ReadOnly Property ImportCount() As RennovexCounter
        Get
        End Get
    End Property

    Private Shared Sub InitializeCounters()
    End Sub

    Public Shared Sub RemoveCounters()
    End Sub

    Private Shared Function InitializeFrameworkCounter(ByVal name As String) As RennovexCounter
    End Function

    Private Shared Function InitializeCounter(ByVal category As String, _
                                              ByVal name As String) As RennovexCounter
    End Function

    Private Shared Sub ReleaseCounters()
    End Sub

    ''' <summary>
    ''' ByRef lets the release replace the caller's field itself, not just a local copy of the
    ''' reference.
    ''' </summary>
    Private Shared Sub ReleaseCounter(ByRef counter As RennovexCounter)
    End Sub
End Class
