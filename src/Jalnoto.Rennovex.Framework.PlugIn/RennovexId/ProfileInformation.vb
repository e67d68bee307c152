Imports Jalnoto.Rennovex.Framework.Core

Namespace RennovexId
''' <summary>
''' A profile stored in the database (table RENNOVEX_Profil), as ProfileChooser lists and
''' previews it.
''' </summary>
Public Class ProfileInformation

    Public Property Name As String

    ''' <summary>
    ''' The profile's description (shown as HTML).
    ''' </summary>
    Public Property Description As String

    Public Property Icon As Image

    ''' <summary>
    ''' The stored profile data (ProfileConfiguration.ConfigurationData).
    ''' </summary>
    Public Property ConfigurationData As String

    ''' <summary>
    ''' Names of the stored profiles, sorted.
    ''' </summary>
    Public Shared Function GetProfileNames(ByVal con As IDbConnection) As IEnumerable(Of String)
        Dim names As New List(Of String)()
        Using cmd As IDbCommand = con.CreateCommand()
            cmd.CommandText = "SELECT ProfilName FROM RENNOVEX_Profil ORDER BY ProfilName"
            Using reader As IDataReader = cmd.ExecuteReader()
                While reader.Read()
                    names.Add(Convert.ToString(reader(0)))
                End While
            End Using
        End Using
        Return names
    End Function

    ''' <summary>
    ''' The stored profile of that name; Nothing when name is Nothing or no such profile exists.
    ''' </summary>
    Public Shared Function GetProfile(ByVal con As IDbConnection, ByVal name As String) As ProfileInformation
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim data As Object
        Using cmd As IDbCommand = con.CreateCommand()
            cmd.CommandText = "SELECT ProfilDaten FROM RENNOVEX_Profil WHERE ProfilName = @param1"
            Dim param As IDbDataParameter = cmd.CreateParameter()
            param.ParameterName = "@param1"
            param.Value = name
            cmd.Parameters.Add(param)
            data = cmd.ExecuteScalar()
        End Using
        If data Is Nothing OrElse IsDBNull(data) Then Return Nothing

        Dim info As New ProfileInformation With {.Name = name, .ConfigurationData = CStr(data), .Icon = My.Resources.Prozess_32}
        Using profile As New ProfileConfiguration(Nothing, info.ConfigurationData)
            info.Description = profile.Description
        End Using
        Return info
    End Function

End Class
End Namespace
