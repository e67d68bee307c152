#Region "Imports"


#End Region
Namespace Interfaces

    ''' <summary>
    ''' Plug-in that builds an Archive from a profile and reports progress while doing so.
    ''' </summary>
    Public Interface IExport
        Inherits Interfaces.IConfigurablePlugIn, IProgressSource

        ''' <summary>
        ''' Performs the export
        ''' </summary>
        ''' <returns>The Archive to store.</returns>
        Function [Export](ByVal profile As Framework.Core.ProfileConfiguration) As Framework.Common.Archive

    End Interface

End Namespace
