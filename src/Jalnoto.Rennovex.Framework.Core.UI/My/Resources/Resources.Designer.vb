Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AboutDialog_Description() As String
            Get
                Return ResourceManager.GetString("AboutDialog_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutDialog_Title() As String
            Get
                Return ResourceManager.GetString("AboutDialog_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AboutDialog_Version() As String
            Get
                Return ResourceManager.GetString("AboutDialog_Version", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AbstractExport_Name() As String
            Get
                Return ResourceManager.GetString("AbstractExport_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Aktualisieren_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Aktualisieren_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AnsichtKacheln_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AnsichtKacheln_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AnsichtListe_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("AnsichtListe_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Archive() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Archive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Column_ToolTip() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Column_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Entries() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Entries", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Error_FileInvalid() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Error_FileInvalid", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Error_FileNotExists() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Error_FileNotExists", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_NothingSelected() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_NothingSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Relations() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Relations", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Search_Message() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Search_Message", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Search_Title() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Search_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Table_ToolTip() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Table_ToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Tables() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Tables", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialogModel_LargeFileHTML() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialogModel_LargeFileHTML", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialogModel_Log_SetArchive() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialogModel_Log_SetArchive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialogModel_Log_SetPath() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialogModel_Log_SetPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Attribut_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Attribut_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BaseModel_Log_Close() As String
            Get
                Return ResourceManager.GetString("BaseModel_Log_Close", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BaseModel_Log_NewInstance() As String
            Get
                Return ResourceManager.GetString("BaseModel_Log_NewInstance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Box_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Box_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Clients_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Clients_48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ClipboardExport_DisplayText() As String
            Get
                Return ResourceManager.GetString("ClipboardExport_DisplayText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClipboardExport_Log_Export() As String
            Get
                Return ResourceManager.GetString("ClipboardExport_Log_Export", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClipboardExport_Message_OK_Text() As String
            Get
                Return ResourceManager.GetString("ClipboardExport_Message_OK_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ClipboardExport_Message_OK_Title() As String
            Get
                Return ResourceManager.GetString("ClipboardExport_Message_OK_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property collapse() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("collapse", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ComputerInfo_24() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("ComputerInfo_24", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DataFeld_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DataFeld_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DataStructureSummary() As String
            Get
                Return ResourceManager.GetString("DataStructureSummary", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DateiTypAlle_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DateiTypAlle_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DefaultUI_Factory_Log_NewInstance() As String
            Get
                Return ResourceManager.GetString("DefaultUI_Factory_Log_NewInstance", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DokumentUnbekannt_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DokumentUnbekannt_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Drucken_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Drucken_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property expand() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("expand", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileExport_DefaultExtension() As String
            Get
                Return ResourceManager.GetString("FileExport_DefaultExtension", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_DisplayText() As String
            Get
                Return ResourceManager.GetString("FileExport_DisplayText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_FileFilter() As String
            Get
                Return ResourceManager.GetString("FileExport_FileFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_Log_Export() As String
            Get
                Return ResourceManager.GetString("FileExport_Log_Export", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_Message_FileExists_Text() As String
            Get
                Return ResourceManager.GetString("FileExport_Message_FileExists_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_Message_FileExists_Title() As String
            Get
                Return ResourceManager.GetString("FileExport_Message_FileExists_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_Message_OK_Text() As String
            Get
                Return ResourceManager.GetString("FileExport_Message_OK_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileExport_Message_OK_Title() As String
            Get
                Return ResourceManager.GetString("FileExport_Message_OK_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Gruppe_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Gruppe_48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hinzufuegen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Hinzufuegen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Klonen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Klonen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Link_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Link_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Loeschen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Loeschen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Loeschen_Dokument_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Loeschen_Dokument_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Neu_Dokument_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Neu_Dokument_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NullMessageDialog_Message() As String
            Get
                Return ResourceManager.GetString("NullMessageDialog_Message", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectViewerDialog_Search_Message() As String
            Get
                Return ResourceManager.GetString("ObjectViewerDialog_Search_Message", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectViewerDialog_Search_Title() As String
            Get
                Return ResourceManager.GetString("ObjectViewerDialog_Search_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectViewerDialogModel_Log_SetObject() As String
            Get
                Return ResourceManager.GetString("ObjectViewerDialogModel_Log_SetObject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OrdnerZu_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("OrdnerZu_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PlugInChooserDialog_ItemToolTip() As String
            Get
                Return ResourceManager.GetString("PlugInChooserDialog_ItemToolTip", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_CloneProfile_Text() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_CloneProfile_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_CloneProfile_Title() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_CloneProfile_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_CloneProfile_Value() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_CloneProfile_Value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_InvalidPlugIn_Line() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_InvalidPlugIn_Line", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_InvalidPlugIn_Text() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_InvalidPlugIn_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_NewProfile_Text() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_NewProfile_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_NewProfile_Title() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_NewProfile_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialog_Message_NewProfile_Value() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialog_Message_NewProfile_Value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_AbortCloneProfile() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_AbortCloneProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_AbortNewProfile() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_AbortNewProfile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_CloneProfileModel() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_CloneProfileModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_CloneProfileModel2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_CloneProfileModel2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_DeleteProfileModel() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_DeleteProfileModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_DeleteProfileModel2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_DeleteProfileModel2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_NewProfileModel() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_NewProfileModel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_NewProfileModel2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_NewProfileModel2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_NoSave() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_NoSave", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_Reload() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_Reload", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Log_Save() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Log_Save", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Message_SaveChanges_Text() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Message_SaveChanges_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Message_SaveChanges_Title() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Message_SaveChanges_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationDialogModel_Status_Save() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationDialogModel_Status_Save", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_DefaultExportPlugIn() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_DefaultExportPlugIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_DefaultFilterPlugIn() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_DefaultFilterPlugIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_DefaultImportPlugIn() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_DefaultImportPlugIn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_AddCommunicator() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_AddCommunicator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_AddCommunicator2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_AddCommunicator2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_AddTransformer() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_AddTransformer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_AddTransformer2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_AddTransformer2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_ChooseExport() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_ChooseExport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_ChooseFilter() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_ChooseFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_ChooseImport() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_ChooseImport", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_MoveCommunicatorDown() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_MoveCommunicatorDown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_MoveCommunicatorUp() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_MoveCommunicatorUp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_MoveTransformerDown() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_MoveTransformerDown", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_MoveTransformerUp() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_MoveTransformerUp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_RemoveCommunicator() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_RemoveCommunicator", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_RemoveCommunicator2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_RemoveCommunicator2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_RemoveTransformer() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_RemoveTransformer", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProfileConfigurationModel_Log_RemoveTransformer2() As String
            Get
                Return ResourceManager.GetString("ProfileConfigurationModel_Log_RemoveTransformer2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Prozess_48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Prozess_48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReferenceViewer_NoArchive() As String
            Get
                Return ResourceManager.GetString("ReferenceViewer_NoArchive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ReferenceViewer_TableNoInArchive() As String
            Get
                Return ResourceManager.GetString("ReferenceViewer_TableNoInArchive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rennovex() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("rennovex", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property RennovexLogo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RennovexLogo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SmtpExport_DisplayText() As String
            Get
                Return ResourceManager.GetString("SmtpExport_DisplayText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SmtpExport_Log_Export() As String
            Get
                Return ResourceManager.GetString("SmtpExport_Log_Export", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SmtpExport_Message_OK_Text() As String
            Get
                Return ResourceManager.GetString("SmtpExport_Message_OK_Text", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SmtpExport_Message_OK_Title() As String
            Get
                Return ResourceManager.GetString("SmtpExport_Message_OK_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SpeichernAlle_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("SpeichernAlle_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Suchen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Suchen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Tabelle_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Tabelle_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Verschieben_oben_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Verschieben_oben_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Verschieben_Unten_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Verschieben_Unten_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ViewerEntryList_GroupTitle_Annex() As String
            Get
                Return ResourceManager.GetString("ViewerEntryList_GroupTitle_Annex", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ViewerEntryList_GroupTitle_Data() As String
            Get
                Return ResourceManager.GetString("ViewerEntryList_GroupTitle_Data", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ViewerEntryList_GroupTitle_Index() As String
            Get
                Return ResourceManager.GetString("ViewerEntryList_GroupTitle_Index", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WatermarkTextBox_DefaultWatermark() As String
            Get
                Return ResourceManager.GetString("WatermarkTextBox_DefaultWatermark", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WebBrowserEx_PrintFooter() As String
            Get
                Return ResourceManager.GetString("WebBrowserEx_PrintFooter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WebBrowserEx_PrintHeader() As String
            Get
                Return ResourceManager.GetString("WebBrowserEx_PrintHeader", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [New]() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("New", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Duplicate() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Duplicate", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Save", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Remove() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Remove", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Refresh() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Search() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Search", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Help() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Info", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DokumentUnbekannt_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DokumentUnbekannt_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ArchiveViewerDialog_Title() As String
            Get
                Return ResourceManager.GetString("ArchiveViewerDialog_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DoesNotExistToCreate() As String
            Get
                Return ResourceManager.GetString("DoesNotExistToCreate", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NotExist() As String
            Get
                Return ResourceManager.GetString("NotExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SuccessfulCreation() As String
            Get
                Return ResourceManager.GetString("SuccessfulCreation", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Success() As String
            Get
                Return ResourceManager.GetString("Success", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FailedCreatingArchive() As String
            Get
                Return ResourceManager.GetString("FailedCreatingArchive", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property [Error]() As String
            Get
                Return ResourceManager.GetString("Error", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Untitled() As String
            Get
                Return ResourceManager.GetString("Untitled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchedToBottom() As String
            Get
                Return ResourceManager.GetString("SearchedToBottom", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SearchBottomReached() As String
            Get
                Return ResourceManager.GetString("SearchBottomReached", resourceCulture)
            End Get
        End Property
    End Module
End Namespace

Namespace My.Resources

    ''' <summary>
    '''  The expand and collapse images under the name the designers use (a class, so its members are not promoted into My.Resources).
    ''' </summary>
    Friend NotInheritable Class common_icons

        Private Sub New()
        End Sub

        Friend Shared ReadOnly Property expand() As System.Drawing.Bitmap
            Get
                Return Resources.expand
            End Get
        End Property

        Friend Shared ReadOnly Property collapse() As System.Drawing.Bitmap
            Get
                Return Resources.collapse
            End Get
        End Property

    End Class

End Namespace
