Partial Public Class RegionEventArgs

#Region " Construction "

  ''' <summary>
  ''' Creates a new event argument of the specified profile and file.
  ''' </summary>
  ''' <param name="file">Path of the file the stage works on; Nothing if there is none yet.</param>
  Public Sub New(ByVal profile As ProfileConfiguration, ByVal file As String)
    MyBase.New(profile)
    m_File = file
  End Sub

#End Region

End Class
