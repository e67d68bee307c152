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

  End Sub

  Public Overrides ReadOnly Property Description As String
    Get
    End Get
  End Property

  Public Overrides ReadOnly Property Name As String
    Get
    End Get
  End Property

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

  End Sub

  Private Shared Function TableFromName(ByVal profile As ProfileConfiguration, ByVal data As DataSet, ByVal name As String) As DataTable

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
