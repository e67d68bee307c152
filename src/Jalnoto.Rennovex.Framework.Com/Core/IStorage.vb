Imports System.Runtime.InteropServices
Imports Jalnoto.Rennovex.Framework.Com.Common
Imports Jalnoto.Rennovex.Framework.Core
Namespace Core
    ''' <summary>
    '''   API Interface for Implementing Provider Data Storage.
    ''' </summary>
    <Guid("E320CDA9-C1E3-4B88-B6E8-0A45775D7A29")> _
    Public Interface IStorage
        ''' <summary>
        '''  Loads the Profile Configuration
        ''' </summary>
        ''' <param name="name">Name of the Profile</param>
        ''' <returns>Current Configuration Data in XML Format</returns>
        Function LoadProfileConfiguration(ByVal name As String) As String

        ''' <summary>
        '''   Saves the Current Profile Configuration Data.
        ''' </summary>
        ''' <param name="name">Name of the Profile</param>
        ''' <param name="data">New Configuration Data in XML Format.</param>
        Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String)


        ''' <summary>
        '''   Removes the Specified Profile from the Storage.
        ''' </summary>
        ''' <param name="name">Name of the Profile</param>
        Sub DeleteProfileConfiguration(ByVal name As String)

        ''' <summary>
        '''   Lists the Available Profiles.
        ''' </summary>
        ''' <returns>All Profile Names</returns>
        Function ListProfileConfigurations() As String()

        ''' <summary>
        '''   Saves a Setting
        ''' </summary>
        ''' <param name="section">Section in which to save the Setting.</param>
        ''' <param name="key">Name of the Setting</param>
        ''' <param name="value">Value of the Setting</param>
        Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String)

        ''' <summary>
        '''   Returns a single Setting
        ''' </summary>
        ''' <param name="section">Section in which to find the Setting.</param>
        ''' <param name="key">Name of the Setting</param>
        Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String

        ''' <summary>
        '''   Lists the Settings for the provided Section
        ''' </summary>
        ''' <param name="section">Section in which to get Settings.</param>
        ''' <returns>List of Settings</returns>
        Function ListSettings(ByVal section As String) As String()

        ''' <summary>
        '''  Deletes a Setting
        ''' </summary>
        ''' <param name="section">Section To delete</param>
        ''' <param name="key">Key to delete</param>
        Sub DeleteSetting(ByVal section As String, ByVal key As String)


        'Data Migration Steps
#Region "Export Workflow"

        ''' <summary>
        ''' Prepares the specified archive for data export.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive definition for data export.</param>
        Sub InitializeNewArchive(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

        ''' <summary>
        ''' Signals the beginning of the archive mapping for export.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive Definition for data export.</param>
        Sub StartExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

        ''' <summary>
        ''' Signals the end of the archive mapping for export.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive Definition for data export.</param>
        ''' <param name="success">Indicates whether or not the Archive Export was successful.</param>
        Sub FinishExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean)

        ''' <summary>
        ''' Requests the Provider to Load Data for the specified Table.
        ''' </summary>
        ''' <param name="profile">Current Profile.</param>
        ''' <param name="arch">Archive for Storage</param>
        ''' <param name="tableDefinition">Table Definition for the Data to Load</param>
        ''' <param name="currentData">The Loaded Table Data.</param>
        ''' <param name="relationData">Current Data (If available) 
        ''' represented by the source side of the Relationship.</param>
        ''' <param name="sourceRelation">Source Relation -- providing additional key information</param>
        ''' <remarks>Supports instances for each Target Key Value</remarks>
        Function LoadData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As ComDataTable, ByVal relationData As ComDataTable, ByVal sourceRelation As Relation) As ComDataTable

        ''' <summary>
        ''' Adds an Annex XML Blob.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch">Archive for Storage</param>
        ''' <remarks>Supports instances for each Target Key Value</remarks>
        Sub AddAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

#End Region


#Region "Import Workflow"
        ''' <summary>
        ''' Signals the beginning of the archive mapping for import.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive Definition for data import.</param>
        Sub StartImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

        ''' <summary>
        ''' Signals the end of the archive mapping for import.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive Definition for data import.</param>
        ''' <param name="success">Indicates whether or not the Archive Import was successful.</param>
        Sub FinishImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean)

        ''' <summary>
        ''' Requests the Provider to Store Data for the specified Table.
        ''' </summary>
        ''' <param name="profile">Current Profile.</param>
        ''' <param name="arch">Archive for Storage</param>
        ''' <param name="tableDefinition">Table Definition for the Data to Load</param>
        ''' <param name="currentData">The Loaded Table Data.</param>
        ''' <param name="relationData">Current Data (If available) 
        ''' represented by the source side of the Relationship.</param>
        ''' <param name="sourceRelation">Source Relation -- providing additional key information</param>
        ''' <remarks>Currently processes One at a Time or Bulk Delivered, based on the DependencyParent Property of the Relation.</remarks>
        Sub StoreData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As ComDataTable, ByVal relationData As ComDataTable, ByVal sourceRelation As Relation)

        ''' <summary>
        ''' Stores an Annex into the Category Object. The Annex is and XML Blob.
        ''' </summary>
        ''' <param name="profile">Profile that is currently executing.</param>
        ''' <param name="arch"> Archive Definition for Storage.</param>
        Sub StoreAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

#End Region

    End Interface

End Namespace
