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
    End Get
  End Property

  Public Overrides ReadOnly Property Name As String
    Get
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

  End Function

#End Region

#Region " Protected Methods "

  ''' <summary>
  ''' Creates the archive.
  ''' </summary>
  ''' <remarks>May be overriden by derived classes.</remarks>
  Protected Overridable Function InitializeArchive(ByVal profile As ProfileConfiguration) As Archive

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

  End Sub

#End Region

End Class
