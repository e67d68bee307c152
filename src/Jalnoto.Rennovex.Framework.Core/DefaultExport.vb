Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Represents the default export plug-in for RENNOVEX.
''' </summary>
Public Class DefaultExport
  Inherits AbstractIO
  Implements IExport

#Region " Fields "

  ''' <summary>
  ''' One filter instance is shared by every DefaultExport. It is used only when the profile has
  ''' no filter plug-in of its own.
  ''' </summary>
  Private Shared m_DefaultFilter As DefaultDataFilter

#End Region

#Region " Construction "

  ''' <summary>
  ''' The shared constructor runs once before the type is first used, so m_DefaultFilter is set
  ''' before ShouldLoadData can run.
  ''' </summary>
  Shared Sub New()
    m_DefaultFilter = New DefaultDataFilter
  End Sub

#End Region

#Region " Standard Properties "

  Public Overrides ReadOnly Property Description As String
    Get
      Return "Exports the data of the profile's data structure from the storage into an archive."
    End Get
  End Property

  Public Overrides ReadOnly Property Name As String
    Get
      Return "Default export"
    End Get
  End Property

#End Region

#Region " Public Methods "

  ''' <summary>
  ''' Exports data according to the definitions in archive profile and creates the archive.
  ''' </summary>
  ''' <remarks>All referentially included data are exported in the same process,
  ''' no external table specified data relations are exported.</remarks>
  Public Overridable Function Export(ByVal profile As ProfileConfiguration) As Archive Implements IExport.Export
    If profile Is Nothing Then Throw New ArgumentNullException("profile")
    Dim storage As IStorage = profile.Framework.Storage
    Dim arch As Archive = InitializeArchive(profile)
    Dim success As Boolean = False
    storage.StartExport(profile, arch)
    Try
      Dim roots As List(Of TableHierarchyNode) = TableHierarchyNode.BuildHierarchy(arch)
      Dim maxNodes As Integer = TableHierarchyNode.CountNodes(roots)
      Dim currentNode As Integer = 0
      Dim data As New DataSet(DataSetName)
      For Each root As TableHierarchyNode In roots
        Export(profile, arch, data, root, currentNode, maxNodes)
      Next

      ' One data entry per table of the structure, in definition order.
      For Each tableDefinition As Table In arch.Tables
        Dim table As DataTable = data.Tables(tableDefinition.Name)
        If table Is Nothing Then table = tableDefinition.CreateDataTable()
        arch.AddDataEx(ToXml(table), tableDefinition.Name, tableDefinition.FriendlyName)
      Next
      storage.AddAnnex(profile, arch)
      success = True
      Return arch
    Finally
      storage.FinishExport(profile, arch, success)
      If Not success Then arch.Dispose()
    End Try
  End Function

  ''' <summary>
  ''' Name of the data set element of the data entries.
  ''' </summary>
  Friend Const DataSetName As String = "RennovexData"

  ''' <summary>
  ''' The XML of a data entry: the table with its schema inside a data set.
  ''' </summary>
  Friend Shared Function ToXml(ByVal table As DataTable) As String
    Using data As New DataSet(DataSetName)
      data.Tables.Add(table.Copy())
      Using writer As New IO.StringWriter(Globalization.CultureInfo.InvariantCulture)
        data.WriteXml(writer, XmlWriteMode.WriteSchema)
        Return writer.ToString()
      End Using
    End Using
  End Function

#End Region

#Region " Protected Methods "

  ''' <summary>
  ''' Creates the archive.
  ''' </summary>
  ''' <remarks>May be overriden by derived classes.</remarks>
  Protected Overridable Function InitializeArchive(ByVal profile As ProfileConfiguration) As Archive
    Dim arch As New Archive()
    arch.LoadStructure(profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataStructure))
    ' Profile metadata first; the storage may override it.
    Dim value As String = profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyAuthor)
    If value IsNot Nothing Then arch.Author = value
    value = profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyGeneratorRennovexId)
    If value IsNot Nothing Then arch.GeneratorRennovexId = value
    value = profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyTemplateRennovexId)
    If value IsNot Nothing Then arch.TemplateRennovexId = value
    Dim archiveDate As Date
    value = profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDate)
    If value IsNot Nothing AndAlso Date.TryParse(value, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, archiveDate) Then
      arch.Date = archiveDate
    Else
      arch.Date = Date.Now
    End If
    If profile.Name IsNot Nothing Then arch.Title = profile.Name
    profile.Framework.Storage.InitializeNewArchive(profile, arch)
    Return arch
  End Function

  ''' <summary>
  ''' Export data according to the specified profile structure definition.
  ''' </summary>
  ''' <param name="arch">Archive definition.</param>
  ''' <param name="data">Output data.</param>
  ''' <param name="node">Table node to process.</param>
  ''' <param name="currentNode">Number of currently processed table node.</param>
  ''' <param name="maxNodes">Total number of table nodes.</param>
  ''' <remarks>May be overriden by derived classes</remarks>
  Protected Overridable Sub Export(ByVal profile As ProfileConfiguration, _
                                   ByVal arch As Archive, _
                                   ByVal data As DataSet, _
                                   ByVal node As TableHierarchyNode, _
                                   ByRef currentNode As Integer, _
                                   ByVal maxNodes As Integer)
    Dim parentData As DataTable = Nothing
    Dim parentNode As TableHierarchyNode = TryCast(node.Parent, TableHierarchyNode)
    If parentNode IsNot Nothing Then parentData = data.Tables(parentNode.Table.Name)

    ' The table has the definition's columns in definition order.
    Dim currentData As DataTable = data.Tables(node.Table.Name)
    If currentData Is Nothing Then
      currentData = node.Table.CreateDataTable()
      data.Tables.Add(currentData)
    End If

    If ShouldLoadData(profile, arch, node.Table, currentData, parentData, node.Relation) Then
      Dim result As DataTable = profile.Framework.Storage.LoadData(profile, arch, node.Table, currentData, parentData, node.Relation)
      ' A storage that returns its own table gets its rows copied into the current table.
      If result IsNot Nothing AndAlso result IsNot currentData Then
        For Each row As DataRow In result.Rows
          currentData.ImportRow(row)
        Next
      End If
      currentNode += 1
      OnProgressChanged(currentNode * 100 \ Math.Max(1, maxNodes), New ProgressState(profile, node.Table.Name))
      For Each child As TableHierarchyNode In node.Nodes
        Export(profile, arch, data, child, currentNode, maxNodes)
      Next
    Else
      IgnoreExport(profile, node, currentNode, maxNodes)
    End If
  End Sub

  ''' <summary>
  ''' Checks whether available data should be loaded as fill table for export process.
  ''' </summary>
  ''' <param name="currentData">Current available data</param>
  ''' <param name="sourceRelation">In some cases data are imported based on a relation.
  ''' This parameter represents the relation, which is used to load the data.</param>
  ''' <returns>(Normally) true</returns>
  Private Shared Function ShouldLoadData(ByVal profile As ProfileConfiguration, _
                                         ByVal arch As Archive, _
                                         ByVal tableDefinition As Table, _
                                         ByVal currentData As DataTable, _
                                         ByVal relationData As DataTable, _
                                         ByVal sourceRelation As Relation) As Boolean
    ' A filter plug-in on the profile replaces the default one. profile must not be Nothing,
    ' because reading FilterPlugIn on Nothing throws NullReferenceException.
    If profile.FilterPlugIn IsNot Nothing Then
      Return profile.FilterPlugIn.ShouldLoadData(profile, arch, tableDefinition, currentData, relationData, sourceRelation)
    End If
    ' The fallback accepts everything, so a profile without a filter exports every data set it
    ' reaches.
    Return m_DefaultFilter.ShouldLoadData(profile, arch, tableDefinition, currentData, relationData, sourceRelation)
  End Function

  ''' <summary>
  ''' Ignores all data of the specified node and its children nodes (in table definition hierarchy).
  ''' </summary>
  ''' <param name="currentNode">Number of currently processed table node.</param>
  ''' <param name="maxNodes">Total number of table nodes.</param>
  ''' <remarks>May be overriden by derived classes.</remarks>
  Protected Overridable Sub IgnoreExport(ByVal profile As ProfileConfiguration, _
                                         ByVal node As TableHierarchyNode, _
                                         ByRef currentNode As Integer, _
                                         ByVal maxNodes As Integer)
    currentNode += 1 + node.GetNodeCount(True)
    OnProgressChanged(currentNode * 100 \ Math.Max(1, maxNodes), New ProgressState(profile, node.Table.Name))
  End Sub

#End Region

End Class
