''' <summary>
''' A framework counter kept in memory (system performance counters are not used, so the
''' counters work on every platform).
''' </summary>
Friend NotInheritable Class RennovexCounter
  Implements IDisposable

  Private ReadOnly m_Category As String
  Private ReadOnly m_Name As String
  Private m_RawValue As Long

  Public Sub New(ByVal category As String, ByVal name As String)
    m_Category = category
    m_Name = name
  End Sub

  Public ReadOnly Property CategoryName As String
    Get
      Return m_Category
    End Get
  End Property

  Public ReadOnly Property CounterName As String
    Get
      Return m_Name
    End Get
  End Property

  Public Property RawValue As Long
    Get
      Return Threading.Interlocked.Read(m_RawValue)
    End Get
    Set(ByVal value As Long)
      Threading.Interlocked.Exchange(m_RawValue, value)
    End Set
  End Property

  Public Function Increment() As Long
    Return Threading.Interlocked.Increment(m_RawValue)
  End Function

  Public Function Decrement() As Long
    Return Threading.Interlocked.Decrement(m_RawValue)
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    m_RawValue = 0
  End Sub

End Class
