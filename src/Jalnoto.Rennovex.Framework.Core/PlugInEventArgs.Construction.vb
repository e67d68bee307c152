Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Partial Public Class PlugInEventArgs

#Region " Construction "

  ''' <summary>
  ''' Creates a new event argument of the specified profile, plug-in and file.
  ''' </summary>
  Public Sub New(ByVal profile As ProfileConfiguration, ByVal plugIn As IPlugIn, ByVal file As String)
    MyBase.New(profile, file)
    m_PlugIn = plugIn
  End Sub

#End Region

End Class
