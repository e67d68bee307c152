Imports System.ComponentModel
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core
Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace Core

    ''' <summary>Storage written for the tests: source rows in memory, stored rows and the calls kept.</summary>
    Public Class CoreStorage
        Implements IStorage

        ''' <summary>
        ''' Rows that LoadData hands out, looked up by the table name from the structure.
        ''' </summary>
        Public ReadOnly Source As New DataSet
        ''' <summary>
        ''' Rows handed to StoreData, kept as ItemArray copies per table name; a later call for the
        ''' same table replaces the earlier list.
        ''' </summary>
        Public ReadOnly Stored As New Dictionary(Of String, List(Of Object()))
        Public ReadOnly Calls As New List(Of String)
        ''' <summary>
        ''' Profiles saved through the storage, keyed by name.
        ''' </summary>
        Public ReadOnly Profiles As New Dictionary(Of String, String)

        Public Sub New()
            Dim person As DataTable = Source.Tables.Add("Person")
            person.Columns.Add("ID", GetType(Integer))
            person.Columns.Add("Name", GetType(String))
            person.Columns.Add("Birthday", GetType(Date))
            ' Birthday dates test that DateTime values survive the round trip. The Address rows 10
            ' and 11 refer to persons 1 and 2 through PersonID.
            person.Rows.Add(1, "Muster", New Date(1970, 1, 2))
            person.Rows.Add(2, "Beispiel", New Date(1980, 3, 4))
            Dim address As DataTable = Source.Tables.Add("Address")
            address.Columns.Add("ID", GetType(Integer))
            address.Columns.Add("PersonID", GetType(Integer))
            address.Columns.Add("City", GetType(String))
            address.Rows.Add(10, 1, "Bern")
            address.Rows.Add(11, 2, "Basel")
        End Sub

        Public Function LoadProfileConfiguration(ByVal name As String) As String Implements IStorage.LoadProfileConfiguration
            Dim data As String = Nothing
            ' An unknown name yields an empty string; UnknownProfileAndUnresolvablePlugInAreErrors
            ' expects the framework to raise ArgumentException in that case.
            Return If(Profiles.TryGetValue(name, data), data, String.Empty)
        End Function

        Public Sub SaveProfileConfiguration(ByVal name As String, ByVal data As String) Implements IStorage.SaveProfileConfiguration
            Profiles(name) = data
        End Sub

        Public Sub DeleteProfileConfiguration(ByVal name As String) Implements IStorage.DeleteProfileConfiguration
            Profiles.Remove(name)
        End Sub

        Public Function ListProfileConfigurations() As String() Implements IStorage.ListProfileConfigurations
            Return Profiles.Keys.ToArray()
        End Function

        Public Sub SaveSetting(ByVal section As String, ByVal key As String, ByVal value As String) Implements IStorage.SaveSetting
        End Sub

        Public Function ReadSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String Implements IStorage.ReadSetting
            ' Settings are not kept; every read returns the default.
            Return defaultValue
        End Function

        Public Function ListSettings(ByVal section As String) As IList(Of String) Implements IStorage.ListSettings
            Return New List(Of String)
        End Function

        Public Sub DeleteSetting(ByVal section As String, ByVal key As String) Implements IStorage.DeleteSetting
        End Sub

        Public Sub InitializeNewArchive(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.InitializeNewArchive
            Calls.Add("InitializeNewArchive")
            arch.Language = "DE"
        End Sub

        Public Sub StartExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StartExport
            Calls.Add("StartExport")
        End Sub

        Public Sub FinishExport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean) Implements IStorage.FinishExport
            Calls.Add("FinishExport " & success)
        End Sub

        Public Function LoadData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As DataTable, ByVal relationData As DataTable, ByVal sourceRelation As Relation) As DataTable Implements IStorage.LoadData
            ' The relation name is added only when a table is loaded through a relation, which
            ' gives records like "LoadData Address PersonAddress".
            Calls.Add("LoadData " & tableDefinition.Name & If(sourceRelation Is Nothing, "", " " & sourceRelation.Name))
            ' relationData is ignored, so every row of the source table is merged in, whatever the
            ' parent rows are.
            currentData.Merge(Source.Tables(tableDefinition.Name))
            Return currentData
        End Function

        Public Sub AddAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.AddAnnex
            Calls.Add("AddAnnex")
        End Sub

        Public Sub StartImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StartImport
            Calls.Add("StartImport")
        End Sub

        Public Sub FinishImport(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal success As Boolean) Implements IStorage.FinishImport
            Calls.Add("FinishImport " & success)
        End Sub

        Public Sub StoreData(ByVal profile As ProfileConfiguration, ByVal arch As Archive, ByVal tableDefinition As Table, ByVal currentData As DataTable, ByVal relationData As DataTable, ByVal sourceRelation As Relation) Implements IStorage.StoreData
            Calls.Add("StoreData " & tableDefinition.Name)
            ' ItemArray takes the row values at the moment of the call, so the comparison in the
            ' import test sees the rows as they were stored.
            Stored(tableDefinition.Name) = currentData.Rows.Cast(Of DataRow)().Select(Function(r) r.ItemArray).ToList()
        End Sub

        Public Sub StoreAnnex(ByVal profile As ProfileConfiguration, ByVal arch As Archive) Implements IStorage.StoreAnnex
            Calls.Add("StoreAnnex")
        End Sub
    End Class

    ''' <summary>Transformer plug-in that passes the file on.</summary>
    Public Class CorePassThroughTransformer
        Implements ITransformer

        ''' <summary>
        ''' This plug-in offers no configuration UI.
        ''' </summary>
        Public ReadOnly Property ConfigurationUI As IConfigurationUI Implements IExtensionComponent.ConfigurationUI
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IPlugIn.Name
            Get
                Return "Core transformer"
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IPlugIn.Description
            Get
                Return "Passes the file on."
            End Get
        End Property

        ''' <summary>
        ''' The incoming path must exist. Returning it unchanged passes the same file on to the next
        ''' step.
        ''' </summary>
        Public Function Transform(ByVal profile As ProfileConfiguration, ByVal data As Archive, ByVal lastTransform As String) As String Implements ITransformer.Transform
            Assert.True(File.Exists(lastTransform))
            Return lastTransform
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Communicator plug-in that copies the file to the path in parameter Core.Target.</summary>
    Public Class CoreCopyCommunicator
        Implements ICommunicator

        Public ReadOnly Property ConfigurationUI As IConfigurationUI Implements IExtensionComponent.ConfigurationUI
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Name As String Implements IPlugIn.Name
            Get
                Return "Core communicator"
            End Get
        End Property

        Public ReadOnly Property Description As String Implements IPlugIn.Description
            Get
                Return "Copies the file."
            End Get
        End Property

        Public Function Send(ByVal profile As ProfileConfiguration, ByVal originalData As Archive, ByVal transformedData As String) As Boolean Implements ICommunicator.Send
            ' Any value at all under "Core.Fail" makes Send report failure before anything is
            ' copied.
            If profile.Parameter("Core.Fail") IsNot Nothing Then Return False
            ' Overwrites the target; the path comes from a parameter set on the profile at run
            ' time.
            File.Copy(transformedData, CStr(profile.Parameter("Core.Target")), True)
            Return True
        End Function

        Public Function Receive(ByVal profile As ProfileConfiguration) As String Implements ICommunicator.Receive
            ' Returns the target path itself, so the import reads the exported file directly. The
            ' import test checks that the file still exists afterwards.
            Return CStr(profile.Parameter("Core.Target"))
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class CoreTests
        Implements IDisposable

        ''' <summary>
        ''' Each test gets its own target file; xUnit creates a new instance for every test and
        ''' calls Dispose afterwards.
        ''' </summary>
        Private ReadOnly m_Target As String = Path.Combine(Path.GetTempPath(), "Core_" & Guid.NewGuid().ToString("N") & ".smx")

        ''' <summary>
        ''' Matches the tables and columns of CoreStorage.Source. The relation PersonAddress links
        ''' Person.ID to Address.PersonID.
        ''' </summary>
        Private Shared Function StructureXml() As String
            Return "<structure>" &
                   "<table name=""Person""><column name=""ID"" type=""Int"" allowNull=""false"" /><column name=""Name"" type=""String"" /><column name=""Birthday"" type=""DateTime"" /></table>" &
                   "<table name=""Address""><column name=""ID"" type=""Int"" allowNull=""false"" /><column name=""PersonID"" type=""Int"" /><column name=""City"" type=""String"" /></table>" &
                   "<relation name=""PersonAddress"" parent=""Person"" child=""Address""><key parent=""ID"" child=""PersonID"" /></relation>" &
                   "</structure>"
        End Function

        ''' <summary>
        ''' Builds a profile named "Core" with the structure, this file's transformer given by its
        ''' full type name, and the communicator string passed in. That string may be empty or name
        ''' no type.
        ''' </summary>
        Private Shared Function NewProfile(ByVal framework As RennovexFramework, ByVal communicator As String) As ProfileConfiguration
            Dim profile As New ProfileConfiguration(framework)
            profile.Name = "Core"
            profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataStructure) = StructureXml()
            profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyTransformers) = GetType(CorePassThroughTransformer).FullName
            profile.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyCommunicators) = communicator
            Return profile
        End Function

        ''' <summary>
        ''' Records every framework event by name, plug-in events together with the plug-in name.
        ''' Progress percentages go to a separate list, so event order can be compared exactly.
        ''' </summary>
        Private Shared Function RecordEvents(ByVal framework As RennovexFramework, ByVal progress As List(Of Integer)) As List(Of String)
            Dim events As New List(Of String)
            AddHandler framework.ExportStarted, Sub(s, e) events.Add("ExportStarted")
            AddHandler framework.ExportFinished, Sub(s, e) events.Add("ExportFinished")
            AddHandler framework.ImportStarted, Sub(s, e) events.Add("ImportStarted")
            AddHandler framework.ImportFinished, Sub(s, e) events.Add("ImportFinished")
            AddHandler framework.TransformationStarted, Sub(s, e) events.Add("TransformationStarted")
            AddHandler framework.TransformationFinished, Sub(s, e) events.Add("TransformationFinished")
            AddHandler framework.CommunicationStarted, Sub(s, e) events.Add("CommunicationStarted")
            AddHandler framework.CommunicationFinished, Sub(s, e) events.Add("CommunicationFinished")
            AddHandler framework.PlugInStarted, Sub(s, e) events.Add("PlugInStarted " & e.PlugIn.Name)
            AddHandler framework.PlugInFinished, Sub(s, e) events.Add("PlugInFinished " & e.PlugIn.Name)
            AddHandler framework.ProgressChanged, Sub(s, e) progress.Add(e.ProgressPercentage)
            Return events
        End Function

        <Fact>
        Public Sub ExportRunsTheChainAndImportStoresTheRowsBack()
            Dim storage As New CoreStorage
            Dim framework As New RennovexFramework(storage)
            ' The profile is saved as ConfigurationData text and then loaded back through the
            ' framework, so the export runs on a parsed profile.
            storage.SaveProfileConfiguration("Core", NewProfile(framework, GetType(CoreCopyCommunicator).FullName).ConfigurationData)
            Dim progress As New List(Of Integer)
            Dim events As List(Of String) = RecordEvents(framework, progress)

            Dim profile As ProfileConfiguration = framework.LoadProfileConfiguration("Core")
            ' The target is a run-time parameter; it is set again after each load.
            profile.Parameter("Core.Target") = m_Target
            Assert.True(framework.Export(Nothing, profile))

            ' Default export, then transformation, then communication, each wrapped in its own
            ' started and finished events.
            Assert.Equal(New String() {"ExportStarted", "PlugInStarted Default export", "PlugInFinished Default export",
                                       "TransformationStarted", "PlugInStarted Core transformer", "PlugInFinished Core transformer", "TransformationFinished",
                                       "CommunicationStarted", "PlugInStarted Core communicator", "PlugInFinished Core communicator", "CommunicationFinished",
                                       "ExportFinished"}, events)
            ' Address is loaded after Person and through the PersonAddress relation.
            Assert.Equal(New String() {"InitializeNewArchive", "StartExport", "LoadData Person", "LoadData Address PersonAddress", "AddAnnex", "FinishExport True"}, storage.Calls)
            Assert.Equal(100, progress.Last())
            ' Progress must never go down and must end at 100. The message lists every value to
            ' help find where it dropped.
            For i As Integer = 1 To progress.Count - 1
                Assert.True(progress(i) >= progress(i - 1), String.Join(",", progress))
            Next
            Assert.True(File.Exists(m_Target))

            events.Clear()
            storage.Calls.Clear()
            progress.Clear()
            ' The profile is loaded afresh for the import, so no state from the export carries
            ' over.
            profile = framework.LoadProfileConfiguration("Core")
            profile.Parameter("Core.Target") = m_Target
            Assert.True(framework.Import(Nothing, profile))

            Assert.Equal(New String() {"ImportStarted", "CommunicationStarted", "PlugInStarted Core communicator", "PlugInFinished Core communicator", "CommunicationFinished",
                                       "TransformationStarted", "PlugInStarted Core transformer", "PlugInFinished Core transformer", "TransformationFinished",
                                       "PlugInStarted Default import", "PlugInFinished Default import", "ImportFinished"}, events)
            ' The import makes no LoadData calls. Each table is stored once, in structure order.
            Assert.Equal(New String() {"StartImport", "StoreData Person", "StoreData Address", "StoreAnnex", "FinishImport True"}, storage.Calls)
            Assert.Equal(100, progress.Last())
            For Each name As String In New String() {"Person", "Address"}
                ' Every stored row must equal its source row value for value, dates included.
                Assert.Equal(storage.Source.Tables(name).Rows.Cast(Of DataRow)().Select(Function(r) r.ItemArray), storage.Stored(name))
            Next
            Assert.True(File.Exists(m_Target), "the received file is the user's, not a temporary one")
        End Sub

        ''' <summary>
        ''' Checks what ConfigurationData keeps and what it drops.
        ''' </summary>
        <Fact>
        Public Sub ConfigurationDataKeepsItemsAndSavedParametersButNotRunTimeOnes()
            Dim framework As New RennovexFramework(New CoreStorage)
            ' An empty configuration string gives a profile with no General items, but its
            ' ConfigurationData is still not empty.
            Dim empty As New ProfileConfiguration(framework, "")
            Assert.Empty(empty.ItemKeys(ProfileConfiguration.c_SectionGeneral))
            Assert.False(String.IsNullOrEmpty(empty.ConfigurationData))

            Dim profile As ProfileConfiguration = NewProfile(framework, "")
            ' Add stores "/data" as a saved value. Parameter later sets "/run" under the same key,
            ' yet the copy reads back "/data", so the run-time value is not written out.
            profile.Add("Path", "/data")
            profile.Parameter("Path") = "/run"
            profile.Parameter("Storage.ChangeNames.Result") = New Hashtable()
            ' An unknown parameter reads as Nothing.
            Assert.Null(profile.Parameter("Unknown"))

            Dim copy As New ProfileConfiguration(framework, profile.ConfigurationData)
            Assert.Equal(StructureXml(), copy.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyDataStructure))
            Assert.Equal("Core", copy.Name)
            Assert.Equal("/data", copy.Get("Path"))
            Assert.Null(copy.Parameter("Storage.ChangeNames.Result"))
            ' The single transformer type name becomes exactly one transformer.
            Assert.Single(copy.Transformers)

            ' Setting an item to an empty string removes its key.
            copy.Item(ProfileConfiguration.c_SectionGeneral, ProfileConfiguration.c_KeyName) = ""
            Assert.DoesNotContain(ProfileConfiguration.c_KeyName, copy.ItemKeys(ProfileConfiguration.c_SectionGeneral))
            ' Malformed XML raises XmlException or a type derived from it.
            Assert.ThrowsAny(Of Xml.XmlException)(Sub() copy.ConfigurationData = "<ProfileConfiguration>")
        End Sub

        <Fact>
        Public Sub UnknownProfileAndUnresolvablePlugInAreErrors()
            Dim storage As New CoreStorage
            Dim framework As New RennovexFramework(storage)
            ' A profile name the storage does not know is an ArgumentException.
            Assert.Throws(Of ArgumentException)(Sub() framework.LoadProfileConfiguration("Missing"))

            Dim events As List(Of String) = RecordEvents(framework, New List(Of Integer))
            Dim profile As ProfileConfiguration = NewProfile(framework, "No.Such.Communicator")
            ' An unresolvable communicator makes Export throw before any work starts: no events
            ' are raised, no storage call is made, and the name is listed in InvalidPlugIns.
            Assert.Throws(Of InvalidOperationException)(Sub() framework.Export(Nothing, profile))
            Assert.Contains("No.Such.Communicator", profile.InvalidPlugIns)
            Assert.Empty(events)
            Assert.Empty(storage.Calls)
        End Sub

        <Fact>
        Public Sub ExportReturnsFalseWhenACommunicatorDoesNotDeliver()
            Dim framework As New RennovexFramework(New CoreStorage)
            Dim events As List(Of String) = RecordEvents(framework, New List(Of Integer))
            Dim profile As ProfileConfiguration = NewProfile(framework, GetType(CoreCopyCommunicator).FullName)
            ' Makes CoreCopyCommunicator.Send return False.
            profile.Parameter("Core.Fail") = "1"
            Assert.False(framework.Export(Nothing, profile))
            ' Even after a failed delivery, ExportFinished is still the last event raised.
            Assert.Equal("ExportFinished", events.Last())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Removes the export target each test may have written.
            If File.Exists(m_Target) Then File.Delete(m_Target)
        End Sub
    End Class

End Namespace
