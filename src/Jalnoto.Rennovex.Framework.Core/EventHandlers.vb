''' <summary>
''' Handler of the export and import start and finish events.
''' </summary>
Public Delegate Sub ProfileEventHandler(ByVal sender As Object, ByVal e As ProfileEventArgs)

''' <summary>
''' Handler of the transformation and communication start and finish events.
''' </summary>
Public Delegate Sub RegionEventHandler(ByVal sender As Object, ByVal e As RegionEventArgs)

''' <summary>
''' Handler of the events raised around a single plug-in.
''' </summary>
Public Delegate Sub PlugInEventHandler(ByVal sender As Object, ByVal e As PlugInEventArgs)
