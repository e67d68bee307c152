Imports Jalnoto.Rennovex.Framework.Core

Namespace DefaultUI
''' <summary>
''' Common base for all windows; carries the shared ErrorProvider and ToolTip.
''' </summary>
Public Class BaseWindow

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
    End Sub

    Private Sub BaseWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    Private Sub BaseWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub
    Private Sub Owner_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Protected Overridable Sub InitializeShortcuts()


    End Sub

    Protected Overridable Sub SetDefaultShortcut(ByVal item As System.Windows.Forms.ToolStripMenuItem, ByVal shortcut As System.Windows.Forms.Keys)

    End Sub
    Protected Overridable Sub RegisterOwner(ByVal owner As System.Windows.Forms.IWin32Window)


    End Sub
    Protected Overridable Sub UnregisterOwner()


    End Sub

    ''' <summary>
    ''' Overloads replaces Form.ShowDialog(owner) only for calls made through a BaseWindow or
    ''' derived reference; a Form-typed reference still calls the Form version.
    ''' </summary>
    Public Overridable Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        Return Nothing
    End Function

    ''' <summary>
    ''' Shadows works the same way: code reading Owner through a Form reference gets Form.Owner.
    ''' </summary>
    Public Overridable Shadows Property Owner() As System.Windows.Forms.Form
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Windows.Forms.Form)

        End Set
    End Property
   
End Class
End Namespace
