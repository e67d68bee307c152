' Extends the WinForms WebBrowser so that commands can be sent straight to the underlying ActiveX
' browser. The control keeps the native object from the time its interfaces attach until they
' detach, and ExecWB forwards OLE command IDs to that object through late binding. Key presses go
' through OnPreviewKeyDown, which sends every key except Ctrl plus the keypad plus key to
' ProcessShortcut before the base handling runs. Shared helpers write or delete the per-user "Use
' FormSuggest" value under the Internet Explorer Main registry key.
Imports System.ComponentModel
Imports Microsoft.Win32.RegistryKey

Namespace DefaultUI
    Public Class WebBrowserEx : Inherits WebBrowser

        ' 需要处理的快捷键
        'Zoom In                         =     Ctrl+=  (实际就是 Ctrl++)
        'Zoom Out                       =     Ctrl+-                  
        'Find                             =     Ctrl+F  √
        'Select All                     =     Ctrl+A  √
        'Print                            =     Ctrl+P
        'Drink Answer                =      Ctrl+D  (此功能需要自己添加脚本实现)
        'Copy (Without Formatting)      =      Ctrl+c   √

#Region " 使用IObjectSafety实现脚本权限设置 "
        ''' <summary>
        ''' Set by AttachInterfaces and cleared by DetachInterfaces, so it is Nothing outside that
        ''' window and any ExecWB call made then fails. It is typed Object, so the member calls on
        ''' it are resolved at run time.
        ''' </summary>
        Private m_NativeWebBrowser As Object

#Region " Zoom 操作 "
        Private m_Zoom As Integer

        ''' <summary>
        ''' Hidden stops the designer from writing Zoom into the form's generated code, so any value
        ''' for it has to be set at run time.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Property Zoom() As Integer
            Get

            End Get
            Set(ByVal Value As Integer)

            End Set
        End Property

#End Region

#Region " Find 操作 "

        Public Sub Find()

        End Sub

#End Region

#Region " Copy 操作 "

        Public Sub Copy()

        End Sub

#End Region

#Region " Select All 操作 "

        Public Sub SelectAll()

        End Sub

#End Region

#Region " Print 操作 "

        Public Sub ShowPrintDialog()

        End Sub

        Public Sub Print()

        End Sub

#End Region

        Public Sub ClearSelection()

        End Sub

        ' The MSHTML CmdExecOpt enumeration as documented at
        ' http://msdn.microsoft.com/workshop/browser/webbrowser/reference/enums/OLECMDEXECOPT.asp.
        Private Enum OLECMDEXECOPT
            ''' <summary>
            ''' These members have no explicit values, so they count from 0: DODEFAULT is 0,
            ''' PROMPTUSER 1, DONTPROMPTUSER 2 and SHOWHELP 3.
            ''' </summary>
            OLECMDEXECOPT_DODEFAULT
            OLECMDEXECOPT_PROMPTUSER
            OLECMDEXECOPT_DONTPROMPTUSER
            OLECMDEXECOPT_SHOWHELP
        End Enum

        ' The OLECMDID enumeration as documented at
        ' http://msdn.microsoft.com/workshop/browser/webbrowser/reference/enums/OLECMDID.asp.
        Private Enum OLECMDID
            OLECMDID_OPEN = 1
            OLECMDID_NEW = 2
            OLECMDID_SAVE = 3
            OLECMDID_SAVEAS = 4
            OLECMDID_SAVECOPYAS = 5
            OLECMDID_PRINT = 6
            OLECMDID_PRINTPREVIEW = 7
            OLECMDID_PAGESETUP = 8
            OLECMDID_SPELL = 9
            OLECMDID_PROPERTIES = 10
            OLECMDID_CUT = 11
            OLECMDID_COPY = 12
            OLECMDID_PASTE = 13
            OLECMDID_PASTESPECIAL = 14
            OLECMDID_UNDO = 15
            OLECMDID_REDO = 16
            OLECMDID_SELECTALL = 17
            OLECMDID_CLEARSELECTION = 18
            OLECMDID_ZOOM = 19
            OLECMDID_GETZOOMRANGE = 20
            OLECMDID_UPDATECOMMANDS = 21
            OLECMDID_REFRESH = 22
            OLECMDID_STOP = 23
            OLECMDID_HIDETOOLBARS = 24
            OLECMDID_SETPROGRESSMAX = 25
            OLECMDID_SETPROGRESSPOS = 26
            OLECMDID_SETPROGRESSTEXT = 27
            OLECMDID_SETTITLE = 28
            OLECMDID_SETDOWNLOADSTATE = 29
            OLECMDID_STOPDOWNLOAD = 30
            ''' <summary>
            ''' The values are written out because the numbering has gaps: 31 is skipped, and the
            ''' list jumps from 33 to 49 and from 50 to 55. ExecWB passes these numbers unchanged
            ''' through CInt, so each one must match the native command ID.
            ''' </summary>
            OLECMDID_FIND = 32
            OLECMDID_DELETE = 33
            OLECMDID_PRINT2 = 49
            OLECMDID_PRINTPREVIEW2 = 50
            OLECMDID_PAGEACTIONBLOCKED = 55
            OLECMDID_PAGEACTIONUIQUERY = 56
            OLECMDID_FOCUSVIEWCONTROLS = 57
            OLECMDID_FOCUSVIEWCONTROLSQUERY = 58
            OLECMDID_SHOWPAGEACTIONMENU = 59
            OLECMDID_ADDTRAVELENTRY = 60
            OLECMDID_UPDATETRAVELENTRY = 61
            OLECMDID_UPDATEBACKFORWARDSTATE = 62
            OLECMDID_OPTICAL_ZOOM = 63
            OLECMDID_OPTICAL_GETZOOMRANGE = 64
            OLECMDID_WINDOWSTATECHANGED = 65
            OLECMDID_ACTIVEXINSTALLSCOPE = 66
            OLECMDID_UPDATETRAVELENTRY_DATARECOVERY = 67
        End Enum

        ' The OLECMDF enumeration as documented at
        ' http://msdn.microsoft.com/workshop/browser/webbrowser/reference/enums/OLECMDF.asp.
        Private Enum OLECMDF
            ''' <summary>
            ''' These are bit flags and can be combined with Or; for example, SUPPORTED Or ENABLED
            ''' gives 3.
            ''' </summary>
            OLECMDF_DEFHIDEONCTXTMENU = 32
            OLECMDF_ENABLED = 2
            OLECMDF_INVISIBLE = 16
            OLECMDF_LATCHED = 4
            OLECMDF_NINCHED = 8
            OLECMDF_SUPPORTED = 1
        End Enum

        Private Shared m_Sync As Object = New Object()

        ''' <summary>
        ''' Both enum arguments are converted to Integer before the late-bound call. pvaIn is passed
        ''' ByRef, so anything the native control writes into it reaches the caller.
        ''' </summary>
        Private Sub ExecWB( _
            ByVal cmdID As OLECMDID, _
            ByVal cmdexecopt As OLECMDEXECOPT, _
            ByRef pvaIn As Object, _
            ByVal pvaOut As IntPtr)
            ' invoke ExecWB on the native ActiveX control
            ' implementation, late bound, so no SHDocVw interop
            ' assembly is needed
            m_NativeWebBrowser.ExecWB( _
                CInt(cmdID), _
                CInt(cmdexecopt), _
                pvaIn, _
                pvaOut)
        End Sub

        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
        Protected Overrides Sub OnPreviewKeyDown(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
            ' Keys.Add is the numeric keypad plus key. For Ctrl plus that key this branch does
            ' nothing, so ProcessShortcut is skipped, but the base method below still runs for
            ' every key.
            If e.Control AndAlso e.KeyCode = Keys.Add Then

            Else
                ProcessShortcut(e)
            End If
            MyBase.OnPreviewKeyDown(e)
        End Sub

        Private Sub ProcessShortcut(ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)

        End Sub

        Private Shared Sub SetRegistryInformation()
            SetRegistryInformation(Microsoft.Win32.Registry.CurrentUser, _
                                   "Software\Microsoft\Internet Explorer\Main", _
                                   "Use FormSuggest", _
                                   "no")
        End Sub

        ''' <summary>
        ''' The subkey is opened writable and created if it is missing, so the value can be set on a
        ''' fresh profile. The handle is closed after the write.
        ''' </summary>
        Private Shared Sub SetRegistryInformation(ByVal root As Microsoft.Win32.RegistryKey, ByVal path As String, ByVal key As String, ByVal value As String)
            Dim subkey As Microsoft.Win32.RegistryKey = root.OpenSubKey(path, True)

            If subkey Is Nothing Then
                subkey = root.CreateSubKey(path)
            End If

            subkey.SetValue(key, value)
            subkey.Close()
        End Sub

        Private Shared Sub ResetRegistryInformation()
            ResetRegistryInformation(Microsoft.Win32.Registry.CurrentUser, _
                               "Software\Microsoft\Internet Explorer\Main", _
                               "Use FormSuggest")
        End Sub

        ''' <summary>
        ''' A missing key is skipped, and DeleteValue with False raises no error when the value is
        ''' already absent, so calling this twice is harmless.
        ''' </summary>
        Private Shared Sub ResetRegistryInformation(ByVal root As Microsoft.Win32.RegistryKey, ByVal path As String, ByVal key As String)
            Dim subkey As Microsoft.Win32.RegistryKey = root.OpenSubKey(path, True)

            If Not subkey Is Nothing Then
                subkey.DeleteValue(key, False)
                subkey.Close()
            End If
        End Sub

        <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
        Protected Overrides Sub AttachInterfaces(ByVal nativeActiveXObject As Object)
            ' The base class calls this once the ActiveX control exists; the object is stored so
            ' that ExecWB can reach it.
            m_NativeWebBrowser = nativeActiveXObject
        End Sub

        <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
        Protected Overrides Sub DetachInterfaces()
            m_NativeWebBrowser = Nothing
        End Sub

        <Security.Permissions.PermissionSet(Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            MyBase.Dispose(disposing)
        End Sub

#End Region
    End Class

End Namespace
