Namespace My.Resources

    ''' <summary>
    '''   A strongly-typed resource class, for looking up localized strings, etc.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        '''   Returns the cached ResourceManager instance used by this class.
        ''' </summary>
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

        ''' <summary>
        '''   Overrides the current thread's CurrentUICulture property for all
        '''   resource lookups using this strongly typed resource class.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Database set to '{0}'.
        ''' </summary>
        Friend ReadOnly Property FrameworkWrapper_Log_SetDatabase() As String
            Get
                Return ResourceManager.GetString("FrameworkWrapper_Log_SetDatabase", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to The event sink '{0}' has no public method EventRaised(String, String); the event was not delivered.
        ''' </summary>
        Friend ReadOnly Property FrameworkWrapper_Log_InvalidEventSink() As String
            Get
                Return ResourceManager.GetString("FrameworkWrapper_Log_InvalidEventSink", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Network availability changed; network available: {0}.
        ''' </summary>
        Friend ReadOnly Property FrameworkWrapper_Log_NetworkChange() As String
            Get
                Return ResourceManager.GetString("FrameworkWrapper_Log_NetworkChange", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to The RennovexId '{0}' is not supported: RENNOVEX_IDMapping has no entry for it.
        ''' </summary>
        Friend ReadOnly Property RennovexIdMapping_Exception_RennovexIdNotSupported() As String
            Get
                Return ResourceManager.GetString("RennovexIdMapping_Exception_RennovexIdNotSupported", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to Calling sub: {0}
        ''' </summary>
        Friend ReadOnly Property StorageHandler_Log_SQLSub() As String
            Get
                Return ResourceManager.GetString("StorageHandler_Log_SQLSub", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to SQL: {0} Parameters: {1}
        ''' </summary>
        Friend ReadOnly Property StorageHandler_Log_SQL() As String
            Get
                Return ResourceManager.GetString("StorageHandler_Log_SQL", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to SQL: {0} Parameters: {1} Duration: {2}
        ''' </summary>
        Friend ReadOnly Property StorageHandler_Log_SQLTiming() As String
            Get
                Return ResourceManager.GetString("StorageHandler_Log_SQLTiming", resourceCulture)
            End Get
        End Property

        ''' <summary>
        '''   Looks up a localized string similar to No data was stored: the statement changed no row.
        ''' </summary>
        Friend ReadOnly Property StorageHandler_Exception_NoDataStored() As String
            Get
                Return ResourceManager.GetString("StorageHandler_Exception_NoDataStored", resourceCulture)
            End Get
        End Property

    End Module
End Namespace
