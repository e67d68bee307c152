''' <summary>
''' A framework counter kept in memory (system performance counters are not used, so the
''' counters work on every platform).
''' </summary>
Friend NotInheritable Class RennovexCounter
  Implements IDisposable

  Private m_RawValue As Long

  ''' <summary>The category and name are the creator's labels; the counter keeps only its value.</summary>
  Public Sub New(ByVal category As String, ByVal name As String)
  End Sub

  Public Function Increment() As Long
    Return Threading.Interlocked.Increment(m_RawValue)
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    m_RawValue = 0
  End Sub

End Class
