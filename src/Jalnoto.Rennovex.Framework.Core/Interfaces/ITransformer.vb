' Configurable plug-in that turns an archive into a string, taking a previous string result as
' lastTransform. Its return type matches the transformedData string that ICommunicator.Send
' accepts.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface ITransformer
        Inherits Interfaces.IConfigurablePlugIn

        Function Transform(ByVal profile As Core.ProfileConfiguration, ByVal data As Common.Archive, ByVal lastTransform As String) As String

    End Interface

End Namespace
