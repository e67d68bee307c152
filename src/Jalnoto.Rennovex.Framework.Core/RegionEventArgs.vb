''' <summary>
''' Represents a profile event argument class containing file information.
''' </summary>
Partial Public Class RegionEventArgs
  Inherits ProfileEventArgs

#Region " Fields "

  Private m_File As String

#End Region

#Region " Public Properties "

  ''' <summary>
  ''' Read-only, so handlers can read the file value but cannot change it.
  ''' </summary>
  Public ReadOnly Property File As String
    Get
      Return m_File
    End Get
  End Property

#End Region

End Class
