Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"), _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")> _
        Public Property ProfileConfigurationDialogSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("ProfileConfigurationDialogSize"), Global.System.Drawing.Size)
            End Get
            Set(ByVal value As Global.System.Drawing.Size)
                Me("ProfileConfigurationDialogSize") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("250")> _
        Public Property ProfileConfigurationSplitterDistance() As Integer
            Get
                Return CType(Me("ProfileConfigurationSplitterDistance"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("ProfileConfigurationSplitterDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("False")> _
        Public Property ProfileConfigurationShowDebug() As Boolean
            Get
                Return CType(Me("ProfileConfigurationShowDebug"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ProfileConfigurationShowDebug") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("")> _
        Public Property ArchiveViewer_LastFile() As String
            Get
                Return CType(Me("ArchiveViewer_LastFile"), String)
            End Get
            Set(ByVal value As String)
                Me("ArchiveViewer_LastFile") = value
            End Set
        End Property

        ''' <summary>Mail server of the error dialog's mail export, as host or host:port.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1:2525")> _
        Public Property SmtpExport_Server() As String
            Get
                Return CType(Me("SmtpExport_Server"), String)
            End Get
            Set(ByVal value As String)
                Me("SmtpExport_Server") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("rennovex@localhost")> _
        Public Property SmtpExport_From() As String
            Get
                Return CType(Me("SmtpExport_From"), String)
            End Get
            Set(ByVal value As String)
                Me("SmtpExport_From") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("support@localhost")> _
        Public Property SmtpExport_To() As String
            Get
                Return CType(Me("SmtpExport_To"), String)
            End Get
            Set(ByVal value As String)
                Me("SmtpExport_To") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("Error report")> _
        Public Property SmtpExport_Subject() As String
            Get
                Return CType(Me("SmtpExport_Subject"), String)
            End Get
            Set(ByVal value As String)
                Me("SmtpExport_Subject") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")> _
        Friend ReadOnly Property Settings() As Global.Jalnoto.Rennovex.Framework.Core.UI.My.MySettings
            Get
                Return Global.Jalnoto.Rennovex.Framework.Core.UI.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
