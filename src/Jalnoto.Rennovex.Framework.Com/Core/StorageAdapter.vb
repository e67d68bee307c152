Namespace Core
    ''' <summary>
    ''' Adapts managed storage to com storage
    ''' </summary>
    Friend NotInheritable Class StorageAdapter
        Implements Framework.Core.Interfaces.IStorage
        Private Shared m_EmptyArray As String() = New String() {}

        ''' <summary>
        ''' Every IStorage member below forwards to this handler with its arguments, the framework
        ''' objects in their COM wrappers. The adapter adds no checks, no state between calls and no
        ''' exception handling, so handler failures reach the framework as thrown.
        ''' </summary>
        Private m_Handler As Core.IStorage
        Private m_Framework As Com.RennovexFramework

        ''' <summary>
        ''' Creates a new storage adapter
        ''' </summary>
        Friend Sub New(ByVal framework As RennovexFramework, ByVal handler As Core.IStorage)
            ' Neither argument is checked. A Nothing handler fails only at the first forwarded
            ' call, with a NullReferenceException.
            m_Framework = framework
            m_Handler = handler
        End Sub

        Friend ReadOnly Property Storage() As Core.IStorage
            Get
                ' Hands out the wrapped handler itself, so work done through it and work done
                ' through the adapter reach the same object.
                Return m_Handler
            End Get
        End Property

        ''' <summary>
        ''' Deletes a profile's configuration
        ''' </summary>
        Public Sub DeleteProfileConfiguration(ByVal name As String) Implements Framework.Core.Interfaces.IStorage.DeleteProfileConfiguration
            m_Handler.DeleteProfileConfiguration(name)
        End Sub

        ''' <summary>
        ''' Deletes a setting from the storage
        ''' </summary>
        Public Sub DeleteSetting(ByVal section As String, ByVal key As String) Implements Framework.Core.Interfaces.IStorage.DeleteSetting
            m_Handler.DeleteSetting(section, key)
        End Sub

        ''' <summary>
        ''' Lists the profiles stored in the default storage
        ''' </summary>
        Public Function ListProfileConfigurations() As String() Implements Framework.Core.Interfaces.IStorage.ListProfileConfigurations
            ' The handler's array is returned as is. An empty or Nothing result is not replaced
            ' here.
            Return m_Handler.ListProfileConfigurations
        End Function

        ''' <summary>
        ''' Lists all of the settings in the specified section
        ''' </summary>
        Public Function ListSettings(ByVal section As String) As System.Collections.Generic.IList(Of String) Implements Framework.Core.Interfaces.IStorage.ListSettings
            Return m_Handler.ListSettings(section)
        End Function

        ''' <summary>
        ''' Loads a profile's configuration from storage
        ''' </summary>
        Public Function LoadProfileConfiguration(ByVal name As String) As String Implements Framework.Core.Interfaces.IStorage.LoadProfileConfiguration
            Return m_Handler.LoadProfileConfiguration(name)
        End Function

        ''' <summary>
        ''' Reads a setting from storage
        ''' </summary>
        Public Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String Implements Framework.Core.Interfaces.IStorage.ReadSetting
            ' Whether defaultValue comes back for a missing key is decided by the handler, not
            ' here.
            Return m_Handler.ReadSetting(section, key, defaultValue)
        End Function

        ''' <summary>
        ''' Saves a profile's configuration to storage
        ''' </summary>
        Public Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String) Implements Framework.Core.Interfaces.IStorage.SaveProfileConfiguration
            m_Handler.SaveProfileConfiguration(name, data)
        End Sub

        ''' <summary>
        ''' Saves a setting to storage
        ''' </summary>
        Public Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String) Implements Framework.Core.Interfaces.IStorage.SaveSetting
            m_Handler.SaveSetting(section, key, value)
        End Sub

        ''' <summary>
        ''' Adds an annex into the archive
        ''' </summary>
        Public Sub AddAnnex(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive) Implements Framework.Core.Interfaces.IStorage.AddAnnex
            m_Handler.AddAnnex(profile, New Common.Archive(arch))
        End Sub

        ''' <summary>
        ''' Called after the content is stored
        ''' </summary>
        Public Sub FinishExport(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive, ByVal success As Boolean) Implements Framework.Core.Interfaces.IStorage.FinishExport
            ' The success flag is forwarded so the handler sees whether the export failed.
            m_Handler.FinishExport(profile, New Common.Archive(arch), success)
        End Sub

        ''' <summary>
        ''' Called before the new archive is added
        ''' </summary>
        Public Sub InitializeNewArchive(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive) Implements Framework.Core.Interfaces.IStorage.InitializeNewArchive
            m_Handler.InitializeNewArchive(profile, New Common.Archive(arch))
        End Sub

        ''' <summary>
        ''' Loads data from the storage
        ''' </summary>
        Public Function LoadData(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive, ByVal tableDefinition As Framework.Common.Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Framework.Common.Relation) As System.Data.DataTable Implements Framework.Core.Interfaces.IStorage.LoadData
            ' The handler's table goes back unchanged, so the framework gets whatever it returns,
            ' including Nothing. None of the data tables or the relation is checked first.
            ' The framework objects go to the handler in their COM wrappers, and the table it
            ' returns is unwrapped again.
            Dim result As ComDataTable = m_Handler.LoadData(profile, New Common.Archive(arch), New Common.Table(tableDefinition), WrapData(currentData), WrapData(relationData), WrapRelation(sourceRelation))
            Return If(result Is Nothing, Nothing, result.DataTable)
        End Function

        ''' <summary>
        ''' Called before the archive is exported
        ''' </summary>
        Public Sub StartExport(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive) Implements Framework.Core.Interfaces.IStorage.StartExport
            m_Handler.StartExport(profile, New Common.Archive(arch))
        End Sub

        ''' <summary>
        ''' Called after the data is imported
        ''' </summary>
        Public Sub FinishImport(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive, ByVal success As Boolean) Implements Framework.Core.Interfaces.IStorage.FinishImport
            ' As with FinishExport, success tells the handler whether the import failed.
            m_Handler.FinishImport(profile, New Common.Archive(arch), success)
        End Sub

        ''' <summary>
        ''' Called before data is imported
        ''' </summary>
        Public Sub StartImport(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive) Implements Framework.Core.Interfaces.IStorage.StartImport
            m_Handler.StartImport(profile, New Common.Archive(arch))
        End Sub

        ''' <summary>
        ''' called when the archive is saved
        ''' </summary>
        Public Sub StoreAnnex(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive) Implements Framework.Core.Interfaces.IStorage.StoreAnnex
            m_Handler.StoreAnnex(profile, New Common.Archive(arch))
        End Sub

        ''' <summary>
        ''' Stores the data
        ''' </summary>
        Public Sub StoreData(ByVal profile As Framework.Core.ProfileConfiguration, ByVal arch As Framework.Common.Archive, ByVal tableDefinition As Framework.Common.Table, ByVal currentData As System.Data.DataTable, ByVal relationData As System.Data.DataTable, ByVal sourceRelation As Framework.Common.Relation) Implements Framework.Core.Interfaces.IStorage.StoreData
            ' Arguments keep the order the interface declares. No rows are filtered or changed
            ' before the handler sees them.
            m_Handler.StoreData(profile, New Common.Archive(arch), New Common.Table(tableDefinition), WrapData(currentData), WrapData(relationData), WrapRelation(sourceRelation))

        End Sub

        ''' <summary>
        ''' A data table in its COM wrapper; Nothing stays Nothing.
        ''' </summary>
        Private Shared Function WrapData(ByVal dt As System.Data.DataTable) As ComDataTable
            If dt Is Nothing Then
                Return Nothing
            End If
            Return New ComDataTable(dt)
        End Function

        ''' <summary>
        ''' A relation in its COM wrapper; Nothing stays Nothing.
        ''' </summary>
        Private Shared Function WrapRelation(ByVal relation As Framework.Common.Relation) As Common.Relation
            If relation Is Nothing Then
                Return Nothing
            End If
            Return New Common.Relation(relation)
        End Function
    End Class
End Namespace
