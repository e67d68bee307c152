' Disposable UI contract whose property names match those of the Windows Forms
' FolderBrowserDialog: description, root folder, selected path and the new-folder button.
' ShowDialog takes an owner window and returns a standard DialogResult.
#Region "Imports"

Imports Jalnoto.Rennovex.Framework.Common

#End Region
Namespace Interfaces

    Public Interface IFolderBrowserDialog

        Inherits Interfaces.IUI, IDisposable

        Property Description As String
        Property RootFolder As System.Environment.SpecialFolder
        Property SelectedPath() As String
        Property ShowNewFolderButton() As Boolean

        Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult

    End Interface

End Namespace
