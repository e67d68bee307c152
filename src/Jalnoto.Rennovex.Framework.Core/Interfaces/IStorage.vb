' Storage back end with three concerns: named profile configurations held as strings, settings
' addressed by section and key, and archive data. Export and import each have a Start and a Finish
' call, and each Finish call also takes a success flag. Between those calls, per-table data moves
' through LoadData or StoreData, and annexes through AddAnnex or StoreAnnex.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface IStorage

        ''' <summary>
        ''' Profile configurations pass in and out as raw strings keyed by name.
        ''' ListProfileConfigurations returns a plain string array.
        ''' </summary>
        Function LoadProfileConfiguration(ByVal name As String) As String
        Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String)
        Sub DeleteProfileConfiguration(ByVal name As String)
        Function ListProfileConfigurations() As String()

        ''' <summary>
        ''' ReadSetting takes a third argument, defaultValue, besides section and key. ListSettings
        ''' returns a string list for one section.
        ''' </summary>
        Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String)
        Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
        Function ListSettings(ByVal section As String) As System.Collections.Generic.IList(Of String)
        Sub DeleteSetting(ByVal section As String, ByVal key As String)

        Sub InitializeNewArchive(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

        Sub StartExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive)
        Sub FinishExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean)
        ''' <summary>
        ''' LoadData takes the same six parameters as IDataFilter.ShouldLoadData and returns a
        ''' DataTable.
        ''' </summary>
        Function LoadData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Relation) As System.Data.DataTable
        Sub AddAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

        Sub StartImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive)
        Sub FinishImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean)
        ''' <summary>
        ''' StoreData takes the same parameters as LoadData, matching IDataFilter.ShouldStoreData,
        ''' but returns nothing.
        ''' </summary>
        Sub StoreData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Relation)
        Sub StoreAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive)

    End Interface

End Namespace
