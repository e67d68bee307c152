' Plug-in that returns a Boolean decision per table for loading and for storing. Both methods take
' the profile, archive, table definition, current data, related data and source relation. These
' six parameters match IStorage.LoadData and IStorage.StoreData one for one, so a filter sees the
' same inputs the storage call receives.
Namespace Interfaces

    Public Interface IDataFilter
        Inherits Interfaces.IPlugIn

        Function ShouldLoadData(ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration, ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive, ByVal tableDefinition As Jalnoto.Rennovex.Framework.Common.Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Jalnoto.Rennovex.Framework.Common.Relation) As Boolean
        Function ShouldStoreData(ByVal profile As Jalnoto.Rennovex.Framework.Core.ProfileConfiguration, ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive, ByVal tableDefinition As Jalnoto.Rennovex.Framework.Common.Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Jalnoto.Rennovex.Framework.Common.Relation) As Boolean

    End Interface

End Namespace
