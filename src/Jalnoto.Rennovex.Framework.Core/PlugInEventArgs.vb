' Extends RegionEventArgs, which carries the profile and a file name, with a read-only reference
' to the plug-in an event concerns.
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Represents all information about plug-ins.
''' </summary>
Partial Public Class PlugInEventArgs
  Inherits RegionEventArgs

#Region " Fields "

  Private m_PlugIn As IPlugIn

#End Region

#Region " Public Properties "

  Public ReadOnly Property PlugIn As IPlugIn
    Get
      Return m_PlugIn
    End Get
  End Property

#End Region

End Class
