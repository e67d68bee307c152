Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

''' <summary>
''' Represents the standard import plug-in.
''' </summary>
Public Class DefaultImport
  Inherits AbstractIO
  Implements IImport

  ''' <summary>
  ''' The full type name is prefixed so the key cannot clash with keys of other types, e.g.
  ''' "Jalnoto.Rennovex.Framework.Core.DefaultImport.UseTableCache". Renaming the class or namespace
  ''' changes the key, and values stored under the old key are no longer found.
  ''' </summary>
  Private Shared ReadOnly c_UseTableCacheKey As String = GetType(DefaultImport).FullName + ".UseTableCache"

  ''' <summary>
  ''' This is a separate shared instance from the one in DefaultExport. It is used only when the
  ''' profile sets no filter plug-in.
  ''' </summary>
  Private Shared m_DefaultFilter As DefaultDataFilter

  ''' <summary>
  ''' Runs once before the type is first used, so the fallback filter exists before any import
  ''' call.
  ''' </summary>
  Shared Sub New()
    m_DefaultFilter = New DefaultDataFilter
  End Sub

  ''' <summary>
  ''' Imports/Loads the archive using the specified profile data.
  ''' </summary>
  ''' <param name="arch">Archive to import. Specify Nothing to use profile default archive.</param>
  ''' <remarks>May disrupt currently edited data if preventative measures does not kick in. Otherwise data in subcontexts are lost.</remarks>
  Public Overridable Sub Import(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IImport.Import
    If profile Is Nothing Then Throw New ArgumentNullException("profile")
    If arch Is Nothing Then
      arch = New Archive()
      arch.LoadStructure(profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataStructure))
    End If
    Dim storage As IStorage = profile.Framework.Storage
    Dim success As Boolean = False
    storage.StartImport(profile, arch)
    Try
      Dim data As DataSet = ReadData(arch)
      Dim roots As List(Of TableHierarchyNode) = TableHierarchyNode.BuildHierarchy(arch)
      Dim maxNodes As Integer = TableHierarchyNode.CountNodes(roots)
      Dim currentNode As Integer = 0
      For Each root As TableHierarchyNode In roots
        Import(profile, arch, data, root, currentNode, maxNodes)
      Next
      storage.StoreAnnex(profile, arch)
      success = True
    Finally
      storage.FinishImport(profile, arch, success)
    End Try
  End Sub

  Public Overrides ReadOnly Property Description As String
    Get
      Return "Imports the data of an archive into the storage."
    End Get
  End Property

  Public Overrides ReadOnly Property Name As String
    Get
      Return "Default import"
    End Get
  End Property

  ''' <summary>
  ''' Reads the data entries of the archive: one table per table definition, with the
  ''' definition's columns in definition order (entries without a definition are ignored).
  ''' </summary>
  Private Shared Function ReadData(ByVal arch As Archive) As DataSet
    Dim data As New DataSet(DefaultExport.DataSetName)
    For Each tableDefinition As Table In arch.Tables
      Dim table As DataTable = tableDefinition.CreateDataTable()
      Dim entry As ArchiveEntry = FindDataEntry(arch, tableDefinition)
      If entry IsNot Nothing Then
        Dim xml As String = arch.GetData(entry)
        If Not String.IsNullOrEmpty(xml) Then
          Using reader As New DataSet(DefaultExport.DataSetName)
            reader.Tables.Add(table)
            reader.ReadXml(New IO.StringReader(xml), XmlReadMode.IgnoreSchema)
            reader.Tables.Remove(table)
          End Using
          table.AcceptChanges()
        End If
      End If
      If Not data.Tables.Contains(table.TableName) Then data.Tables.Add(table)
    Next
    Return data
  End Function

  Private Shared Function FindDataEntry(ByVal arch As Archive, ByVal tableDefinition As Table) As ArchiveEntry
    Dim entry As ArchiveEntry = arch.Entries.Find(tableDefinition.Name, EntryType.Data)
    If entry IsNot Nothing Then Return entry
    Return arch.Entries.OfEntryType(EntryType.Data).FirstOrDefault( _
      Function(e) String.Equals(IO.Path.GetFileNameWithoutExtension(If(e.Name, "")), tableDefinition.Name, StringComparison.OrdinalIgnoreCase))
  End Function

  ''' <summary>
  ''' Imports/Loads archive data for the specified table hierarchy node.
  ''' </summary>
  ''' <param name="currentNode">Number of currently processed table node.</param>
  ''' <param name="maxNodes">Total number of table nodes.</param>
  Protected Overridable Sub Import(ByVal profile As ProfileConfiguration, _
                                   ByVal arch As Archive, _
                                   ByVal data As DataSet, _
                                   ByVal node As TableHierarchyNode, _
                                   ByRef currentNode As Integer, _
                                   ByVal maxNodes As Integer)
    Dim currentData As DataTable = TableFromName(profile, data, node.Table.Name)
    Dim parentData As DataTable = Nothing
    Dim parentNode As TableHierarchyNode = TryCast(node.Parent, TableHierarchyNode)
    If parentNode IsNot Nothing Then parentData = TableFromName(profile, data, parentNode.Table.Name)

    If currentData IsNot Nothing AndAlso ShouldStoreData(profile, arch, node.Table, currentData, parentData, node.Relation) Then
      profile.Framework.Storage.StoreData(profile, arch, node.Table, currentData, parentData, node.Relation)
    End If
    currentNode += 1
    OnProgressChanged(currentNode * 100 \ Math.Max(1, maxNodes), New ProgressState(profile, node.Table.Name))
    For Each child As TableHierarchyNode In node.Nodes
      Import(profile, arch, data, child, currentNode, maxNodes)
    Next
  End Sub

  Private Shared Function TableFromName(ByVal profile As ProfileConfiguration, ByVal data As DataSet, ByVal name As String) As DataTable
    If data Is Nothing OrElse name Is Nothing Then Return Nothing
    If data.Tables.Contains(name) Then Return data.Tables(name)
    For Each table As DataTable In data.Tables
      If String.Equals(table.TableName, name, StringComparison.OrdinalIgnoreCase) Then Return table
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Checks whether available data should be stored in the archive.
  ''' </summary>
  ''' <param name="tableDefinition">Table definition currently processed</param>
  ''' <param name="currentData">Current available data</param>
  ''' <param name="sourceRelation">In some cases data are imported based on a relation.
  ''' This parameter represents the relation, which is used to load the data.</param>
  ''' <returns>(Normally) true</returns>
  Private Shared Function ShouldStoreData(ByVal profile As ProfileConfiguration, _
                                          ByVal arch As Archive, _
                                          ByVal tableDefinition As Table, _
                                          ByVal currentData As DataTable, _
                                          ByVal relationData As DataTable, _
                                          ByVal sourceRelation As Relation) As Boolean
    ' A filter plug-in on the profile overrides the pass-through default. profile must not be
    ' Nothing, or the property access throws.
    If profile.FilterPlugIn IsNot Nothing Then
      Return profile.FilterPlugIn.ShouldStoreData(profile, arch, tableDefinition, currentData, relationData, sourceRelation)
    End If
    ' The default filter accepts every data set, so without a profile filter all imported data
    ' is stored.
    Return m_DefaultFilter.ShouldStoreData(profile, arch, tableDefinition, currentData, relationData, sourceRelation)
  End Function

End Class
