#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    ''' <summary>
    ''' List of an archive's entries. The Show flags choose which kinds of entry appear.
    ''' </summary>
    Public Interface IViewerEntryList
        Inherits Interfaces.IUI, IDisposable

        ''' <summary>
        ''' Raised when SelectedEntry changes.
        ''' </summary>
        Event SelectedEntryChanged As EventHandler
        Property Archive As Archive
        Property SelectedEntry As ArchiveEntry

        Property ShowIndex As Boolean
        Property ShowData As Boolean
        Property ShowAnnex As Boolean

        ''' <summary>
        ''' Raised before and after the entry list loads its data in the background.
        ''' </summary>
        Event DataLoading As EventHandler
        Event DataLoaded As EventHandler

        ''' <summary>
        ''' Blocks until a running background load has finished.
        ''' </summary>
        Sub WaitForData()

    End Interface

End Namespace
