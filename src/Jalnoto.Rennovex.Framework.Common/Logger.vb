#Region "Imports Statements"


#End Region

#Region "Namespace Enumerations"

'''<summary>
'''Column data type
'''</summary>
Public Enum ColumnType
    ''' <summary>
    ''' Values count up from 0 in order, so inserting or reordering members renumbers the ones
    ''' after.
    ''' </summary>
    Base64Binary
    [Boolean]
    [Byte]
    DateTime
    [Decimal]
    [Double]
    Duration
    [Float]
    [Int]
    [Long]
    [Short]
    [String]
End Enum

'''<summary>
'''Entry type
'''</summary>
Public Enum EntryType
    Index
    Data
    Annex
End Enum

'''<summary>
'''Validation state
'''</summary>
Public Enum ValidationMode
    ''' <summary>
    ''' As value 0, None is what an unset ValidationMode field holds.
    ''' </summary>
    None
    NewData
    All
End Enum

#End Region

#Region "Logging"

'''<summary>
'''Shared logging facade. Each category is a TraceSource of that name; registered listeners
'''receive the events of every category, and Level is the switch of all of them.
'''</summary>
Public NotInheritable Class LogFacade

    '''<summary>Category of the overloads without one.</summary>
    Public Const DefaultCategory As String = "Jalnoto.Rennovex.Framework"

    Private Shared ReadOnly m_Lock As New Object
    Private Shared ReadOnly m_Sources As New Dictionary(Of String, TraceSource)(StringComparer.Ordinal)
    Private Shared ReadOnly m_Listeners As New List(Of TraceListener)
    Private Shared m_Level As SourceLevels = SourceLevels.Warning

    Private Sub New()
    End Sub

    '''<summary>Level of every category; the default logs warnings and worse.</summary>
    Public Shared Property Level() As SourceLevels
        Get
            Return m_Level
        End Get
        Set(ByVal value As SourceLevels)
            SyncLock m_Lock
                m_Level = value
                For Each ts As TraceSource In m_Sources.Values
                    ts.Switch.Level = value
                Next
            End SyncLock
        End Set
    End Property

    '''<summary>True when Level lets informations through.</summary>
    Public Shared ReadOnly Property IsInfoEnabled() As Boolean
        Get
            Return (m_Level And SourceLevels.Information) = SourceLevels.Information
        End Get
    End Property

    '''<summary>True when Level lets debug (verbose) messages through.</summary>
    Public Shared ReadOnly Property IsDebugEnabled() As Boolean
        Get
            Return (m_Level And SourceLevels.Verbose) = SourceLevels.Verbose
        End Get
    End Property

    '''<summary>Adds a listener to every category (present and future).</summary>
    Public Shared Sub Register(ByVal listener As TraceListener)
        If listener Is Nothing Then Return
        SyncLock m_Lock
            If m_Listeners.Contains(listener) Then Return
            m_Listeners.Add(listener)
            For Each ts As TraceSource In m_Sources.Values
                ts.Listeners.Add(listener)
            Next
        End SyncLock
    End Sub

    '''<summary>Removes a listener from every category.</summary>
    Public Shared Sub Unregister(ByVal listener As TraceListener)
        If listener Is Nothing Then Return
        SyncLock m_Lock
            m_Listeners.Remove(listener)
            For Each ts As TraceSource In m_Sources.Values
                ts.Listeners.Remove(listener)
            Next
        End SyncLock
    End Sub

    Public Shared Sub LogDebug(ByVal category As String, ByVal message As String)
        Trace(category, TraceEventType.Verbose, message)
    End Sub

    Public Shared Sub LogInfo(ByVal message As String)
        LogInfo(DefaultCategory, message)
    End Sub

    Public Shared Sub LogInfo(ByVal category As String, ByVal message As String)
        Trace(category, TraceEventType.Information, message)
    End Sub

    Public Shared Sub LogWarn(ByVal message As String)
        LogWarn(DefaultCategory, message)
    End Sub

    Public Shared Sub LogWarn(ByVal category As String, ByVal message As String)
        Trace(category, TraceEventType.Warning, message)
    End Sub

    '''<summary>Logs an exception (its text with the stack trace) as an error of the default category.</summary>
    Public Shared Sub LogError(ByVal ex As Exception)
        If ex Is Nothing Then Return
        Dim ts As TraceSource = GetSource(DefaultCategory)
        If ts.Switch.ShouldTrace(TraceEventType.Error) Then ts.TraceData(TraceEventType.Error, 0, ex)
    End Sub

    Public Shared Sub LogCritical(ByVal category As String, ByVal message As String)
        Trace(category, TraceEventType.Critical, message)
    End Sub

    '''<summary>Logs a message followed by the exception text.</summary>
    Public Shared Sub LogCritical(ByVal category As String, ByVal ex As Exception, ByVal message As String)
        If ex Is Nothing Then
            Trace(category, TraceEventType.Critical, message)
        Else
            Trace(category, TraceEventType.Critical, message & Environment.NewLine & ex.ToString())
        End If
    End Sub

    Private Shared Sub Trace(ByVal category As String, ByVal eventType As TraceEventType, ByVal message As String)
        Dim ts As TraceSource = GetSource(category)
        If ts.Switch.ShouldTrace(eventType) Then ts.TraceEvent(eventType, 0, message)
    End Sub

    '''<summary>The TraceSource of a category, holding the registered listeners.</summary>
    Private Shared Function GetSource(ByVal category As String) As TraceSource
        If String.IsNullOrEmpty(category) Then category = DefaultCategory
        SyncLock m_Lock
            Dim ts As TraceSource = Nothing
            If Not m_Sources.TryGetValue(category, ts) Then
                ts = New TraceSource(category, m_Level)
                ts.Switch.Level = m_Level
                ts.Listeners.Clear()
                For Each l As TraceListener In m_Listeners
                    ts.Listeners.Add(l)
                Next
                m_Sources.Add(category, ts)
            End If
            Return ts
        End SyncLock
    End Function

End Class

#End Region
