Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core

Namespace RennovexId
''' <summary>
''' Builds the data filter definition that ProfileFilterEditor saves into a profile.
''' </summary>
Public NotInheritable Class ProfileFilterWorker

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Returns a definition holding the given tables, in their order.
    ''' </summary>
    Public Shared Function CreateConfig(ByVal tables As IEnumerable(Of Table)) As DataFilterConfig
        Dim config As New DataFilterConfig()
        config.ValidatedTables = tables.ToList()
        Return config
    End Function

End Class
End Namespace
