' Configurable plug-in that takes an archive into a profile's target and reports its progress
' through ProgressChanged.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface IImport
        Inherits Interfaces.IConfigurablePlugIn, IProgressSource

        Sub Import(ByVal profile As Core.ProfileConfiguration, ByVal arch As Common.Archive)

    End Interface

End Namespace
