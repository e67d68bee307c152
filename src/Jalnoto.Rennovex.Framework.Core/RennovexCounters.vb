Imports Jalnoto.Rennovex.Framework.Common

''' <summary>
''' Friend, so these counters are visible only inside this assembly. All counter state is Shared,
''' giving one set per AppDomain.
''' </summary>
Friend NotInheritable Class RennovexCounters
    ''' <summary>
    ''' Instances carry no state; InitializeCounters creates one only as the marker that the Shared
    ''' counters exist.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Lock object shared across every access to the Shared counter fields below.
    ''' </summary>
    Private Shared m_Lock As New Object()
    ''' <summary>
    ''' Non-Nothing once InitializeCounters has created all six counters, and reset to Nothing by
    ''' ReleaseCounters so that a later property read builds a fresh set.
    ''' </summary>
    Private Shared m_Instance As RennovexCounters

    Private Shared m_PlugInCount As RennovexCounter
    Private Shared m_PlugInAccess As RennovexCounter
    Private Shared m_UICount As RennovexCounter
    Private Shared m_UIAccess As RennovexCounter
    Private Shared m_ExportCount As RennovexCounter
    Private Shared m_ImportCount As RennovexCounter

    ''' <summary>
    ''' Each counter getter first runs InitializeCounters, so reading any one of them creates all
    ''' six, either on first use or after RemoveCounters.
    ''' </summary>
    Public Shared ReadOnly Property PlugInCount() As RennovexCounter
        Get
            InitializeCounters()
            Return m_PlugInCount
        End Get
    End Property

    Public Shared ReadOnly Property PlugInAccess() As RennovexCounter
        Get
            InitializeCounters()
            Return m_PlugInAccess
        End Get
    End Property

    Public Shared ReadOnly Property UICount() As RennovexCounter
        Get
            InitializeCounters()
            Return m_UICount
        End Get
    End Property

    Public Shared ReadOnly Property UIAccess() As RennovexCounter
        Get
            InitializeCounters()
            Return m_UIAccess
        End Get
    End Property

    Public Shared ReadOnly Property ExportCount() As RennovexCounter
        Get
            InitializeCounters()
            Return m_ExportCount
        End Get
    End Property

    Public Shared ReadOnly Property ImportCount() As RennovexCounter
        Get
            InitializeCounters()
            Return m_ImportCount
        End Get
    End Property

    Private Shared Sub InitializeCounters()
        SyncLock m_Lock
            ' The marker is checked inside the lock, so concurrent first readers create the
            ' counters only once.
            If m_Instance IsNot Nothing Then Exit Sub
            m_PlugInCount = InitializeFrameworkCounter("PlugInCount")
            m_PlugInAccess = InitializeFrameworkCounter("PlugInAccess")
            m_UICount = InitializeFrameworkCounter("UICount")
            m_UIAccess = InitializeFrameworkCounter("UIAccess")
            m_ExportCount = InitializeFrameworkCounter("ExportCount")
            m_ImportCount = InitializeFrameworkCounter("ImportCount")
            ' The marker is set last. If any counter constructor above throws, m_Instance stays
            ' Nothing and the next property read retries the whole set.
            m_Instance = New RennovexCounters()
        End SyncLock
    End Sub

    Public Shared Sub RemoveCounters()
        ' The counters live in memory only, so releasing them removes them.
        ReleaseCounters()
    End Sub

    ''' <summary>
    ''' All framework counters share one category, so only the name differs, e.g. ("Rennovex
    ''' Framework", "UICount").
    ''' </summary>
    Private Shared Function InitializeFrameworkCounter(ByVal name As String) As RennovexCounter
        Return InitializeCounter("Rennovex Framework", name)
    End Function

    Private Shared Function InitializeCounter(ByVal category As String, _
                                              ByVal name As String) As RennovexCounter
        Return New RennovexCounter(category, name)
    End Function

    Private Shared Sub ReleaseCounters()
        ' This takes the same lock as InitializeCounters, so a release cannot interleave with
        ' creating the counters.
        SyncLock m_Lock
            ReleaseCounter(m_PlugInCount)
            ReleaseCounter(m_PlugInAccess)
            ReleaseCounter(m_UICount)
            ReleaseCounter(m_UIAccess)
            ReleaseCounter(m_ExportCount)
            ReleaseCounter(m_ImportCount)
            ' Clearing the marker lets InitializeCounters build a new set on the next read.
            m_Instance = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' ByRef lets the release replace the caller's field itself, not just a local copy of the
    ''' reference.
    ''' </summary>
    Private Shared Sub ReleaseCounter(ByRef counter As RennovexCounter)
        ' A field that is already Nothing, as before the first initialization or after an earlier
        ' release, is skipped rather than disposed.
        If counter IsNot Nothing Then counter.Dispose()
        counter = Nothing
    End Sub
End Class
