Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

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

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property Checked_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Checked_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FileCommunicator_Description() As String
            Get
                Return ResourceManager.GetString("FileCommunicator_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileCommunicator_FileDescription() As String
            Get
                Return ResourceManager.GetString("FileCommunicator_FileDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileCommunicator_Name() As String
            Get
                Return ResourceManager.GetString("FileCommunicator_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileCommunicator_PathDescription() As String
            Get
                Return ResourceManager.GetString("FileCommunicator_PathDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileLoadExport_Description() As String
            Get
                Return ResourceManager.GetString("FileLoadExport_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileLoadExport_FileDescription() As String
            Get
                Return ResourceManager.GetString("FileLoadExport_FileDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileLoadExport_Name() As String
            Get
                Return ResourceManager.GetString("FileLoadExport_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileLoadExport_PathDescription() As String
            Get
                Return ResourceManager.GetString("FileLoadExport_PathDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileSaveImport_Description() As String
            Get
                Return ResourceManager.GetString("FileSaveImport_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileSaveImport_FileDescription() As String
            Get
                Return ResourceManager.GetString("FileSaveImport_FileDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileSaveImport_Name() As String
            Get
                Return ResourceManager.GetString("FileSaveImport_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileSaveImport_PathDescription() As String
            Get
                Return ResourceManager.GetString("FileSaveImport_PathDescription", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileViewer_Description() As String
            Get
                Return ResourceManager.GetString("FileViewer_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileViewer_Name() As String
            Get
                Return ResourceManager.GetString("FileViewer_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Prozess_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Prozess_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RemoveDataTransformer_Description() As String
            Get
                Return ResourceManager.GetString("RemoveDataTransformer_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RemoveDataTransformer_Name() As String
            Get
                Return ResourceManager.GetString("RemoveDataTransformer_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileChooser_StartManager() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileChooser_StartManager", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileDataFilter_Description() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileDataFilter_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileDataFilter_Name() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileDataFilter_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileFilterEditor_Column_Check() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileFilterEditor_Column_Check", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileFilterEditor_Column_Name() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileFilterEditor_Column_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileFilterEditor_Column_Object() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileFilterEditor_Column_Object", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileFilterEditor_Column_RennovexId() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileFilterEditor_Column_RennovexId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileFilterEditor_State_LoadingData() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileFilterEditor_State_LoadingData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Chooser_Filter() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Chooser_Filter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Chooser_Title() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Chooser_Title", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Description() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Description", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_BrowseForDB() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_BrowseForDB", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_DBInAssemblyDirectory() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_DBInAssemblyDirectory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_DBInCurrentDirectory() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_DBInCurrentDirectory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_DBInEntryDirectory() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_DBInEntryDirectory", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_DBPath() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_DBPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_DBUnavailable() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_DBUnavailable", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_InvalidParentRennovexId() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_InvalidParentRennovexId", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Log_InvalidType() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Log_InvalidType", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Name() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Name", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Progress_BuildStructure() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Progress_BuildStructure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Progress_ImportStructure() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Progress_ImportStructure", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Progress_LoadData() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Progress_LoadData", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RennovexId_ProfileImport_Progress_SaveFile() As String
            Get
                Return ResourceManager.GetString("RennovexId_ProfileImport_Progress_SaveFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Suchen_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Suchen_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Unchecked_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Unchecked_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property check() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("check", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property search16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("search16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property uncheck() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("uncheck", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
