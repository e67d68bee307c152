' Event contract for observing runs, adding Started and Finished pairs to the inherited
' ProgressChanged event.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface IFrameworkEvents
        Inherits IProgressSource

        ''' <summary>
        ''' Export and import events carry a ProfileEventHandler, so their handlers are told about a
        ''' whole profile run.
        ''' </summary>
        Event ExportStarted As ProfileEventHandler
        Event ExportFinished As ProfileEventHandler
        Event ImportStarted As ProfileEventHandler
        Event ImportFinished As ProfileEventHandler

        ''' <summary>
        ''' Transformation and communication events use RegionEventHandler instead, and plug-in
        ''' events use PlugInEventHandler.
        ''' </summary>
        Event TransformationStarted As RegionEventHandler
        Event TransformationFinished As RegionEventHandler
        Event CommunicationStarted As RegionEventHandler
        Event CommunicationFinished As RegionEventHandler
        Event PlugInStarted As PlugInEventHandler
        Event PlugInFinished As PlugInEventHandler

    End Interface

End Namespace
