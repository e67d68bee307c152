' Configurable plug-in that moves data for a profile. Send gets both the original archive and its
' transformed text and returns a Boolean. Receive returns a string for the profile.
#Region "Imports"


#End Region
Namespace Interfaces

    Public Interface ICommunicator
        Inherits Interfaces.IConfigurablePlugIn

        Function Send(ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration, ByVal originalData As Framework.Common.Archive, ByVal transformedData As String) As Boolean
        Function Receive(ByVal profile As Core.ProfileConfiguration) As String

    End Interface

End Namespace
