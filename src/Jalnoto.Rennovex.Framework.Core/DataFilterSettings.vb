Imports Jalnoto.Rennovex.Framework.Common

''' <summary>
''' The data filter definition of a profile, saved as XML in General/DataFilter.
''' </summary>
Public Class DataFilterSettings

  Private ReadOnly m_Profile As ProfileConfiguration

  Public Sub New(ByVal profile As ProfileConfiguration)
    If profile Is Nothing Then Throw New ArgumentNullException("profile")
    m_Profile = profile
  End Sub

  ''' <summary>
  ''' Gets or sets the filter definition; Nothing if the profile has none.
  ''' </summary>
  ''' <remarks>Thread-safe: each access reads or writes the profile item.</remarks>
  Public Property Config As DataFilterConfig
    Get
      Return DataFilterConfig.Parse(m_Profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataFilter))
    End Get
    Set(ByVal value As DataFilterConfig)
      If value Is Nothing Then
        m_Profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataFilter) = Nothing
      Else
        m_Profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataFilter) = value.ToXml()
      End If
    End Set
  End Property

End Class

''' <summary>
''' A data filter definition: the tables chosen for the profile.
''' </summary>
Public Class DataFilterConfig

  Private m_ValidatedTables As IList(Of Table) = New List(Of Table)

  Public Property ValidatedTables As IList(Of Table)
    Get
      Return m_ValidatedTables
    End Get
    Set(ByVal value As IList(Of Table))
      m_ValidatedTables = If(value, New List(Of Table))
    End Set
  End Property

  ''' <summary>
  ''' Writes the definition as &lt;DataFilter&gt;&lt;Table name catalog schema type/&gt;...&lt;/DataFilter&gt;.
  ''' </summary>
  Public Function ToXml() As String
    Dim root As New XElement("DataFilter")
    For Each t As Table In m_ValidatedTables
      If t Is Nothing Then Continue For
      root.Add(New XElement("Table", New XAttribute("name", If(t.Name, "")), New XAttribute("catalog", If(t.CatalogName, "")), _
                            New XAttribute("schema", If(t.Schema, "")), New XAttribute("type", If(t.TableType, ""))))
    Next
    Return root.ToString(SaveOptions.DisableFormatting)
  End Function

  ''' <summary>
  ''' Reads a definition written by ToXml; Nothing for an empty value.
  ''' </summary>
  Public Shared Function Parse(ByVal xml As String) As DataFilterConfig
    If String.IsNullOrEmpty(xml) Then Return Nothing
    Dim config As New DataFilterConfig
    For Each element As XElement In XElement.Parse(xml).Elements("Table")
      config.ValidatedTables.Add(New Table() With {.Name = CStr(element.Attribute("name")), _
                                                   .CatalogName = NullIfEmpty(CStr(element.Attribute("catalog"))), _
                                                   .Schema = NullIfEmpty(CStr(element.Attribute("schema"))), _
                                                   .TableType = NullIfEmpty(CStr(element.Attribute("type")))})
    Next
    Return config
  End Function

  Private Shared Function NullIfEmpty(ByVal value As String) As String
    If String.IsNullOrEmpty(value) Then Return Nothing
    Return value
  End Function

End Class
