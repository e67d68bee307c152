' Keeps a dialog in front of the window that owns it. ShowDialog records the owner and resolves it
' to a Form, then listens for that form's Activated event so that a visible modal window brings
' itself back to the front and activates. The subscription is removed when ShowDialog returns or
' throws and when the window closes, and RegisterOwner clears any earlier owner first, so at most
' one owner is hooked at a time.
Imports Jalnoto.Rennovex.Framework.Core

Namespace DefaultUI
Public Class BaseWindow

    ''' <summary>
    ''' The form that owns this window while it is shown through ShowDialog(owner).
    ''' </summary>
    Private m_OwnerForm As System.Windows.Forms.Form

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        ' Runs after the base Load handlers, so derived shortcut setup sees their results.
        InitializeShortcuts()
    End Sub

    Private Sub BaseWindow_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub
    Private Sub BaseWindow_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        UnregisterOwner()
    End Sub
    Private Sub Owner_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A modal window stays in front of its owner
        If Me.Visible AndAlso Me.Modal Then
            Me.BringToFront()
            Me.Activate()
        End If
    End Sub
    ''' <summary>
    ''' Hook for derived windows to set their menu shortcuts, called on load.
    ''' </summary>
    Protected Overridable Sub InitializeShortcuts()
    End Sub

    Protected Overridable Sub SetDefaultShortcut(ByVal item As System.Windows.Forms.ToolStripMenuItem, ByVal shortcut As System.Windows.Forms.Keys)

    End Sub
    Protected Overridable Sub RegisterOwner(ByVal owner As System.Windows.Forms.IWin32Window)
        ' Clearing the previous owner first keeps at most one Activated subscription.
        UnregisterOwner()
        If owner Is Nothing Then Exit Sub
        m_OwnerForm = TryCast(owner, System.Windows.Forms.Form)
        If m_OwnerForm Is Nothing Then
            ' An owner given only as a window handle is looked up as a Form; a window that is not
            ' a WinForms form resolves to Nothing and is not hooked.
            m_OwnerForm = TryCast(System.Windows.Forms.Control.FromHandle(owner.Handle), System.Windows.Forms.Form)
        End If
        If m_OwnerForm IsNot Nothing Then
            AddHandler m_OwnerForm.Activated, AddressOf Owner_Activated
        End If
    End Sub
    Protected Overridable Sub UnregisterOwner()
        If m_OwnerForm IsNot Nothing Then
            RemoveHandler m_OwnerForm.Activated, AddressOf Owner_Activated
            m_OwnerForm = Nothing
        End If
    End Sub

    Public Overridable Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
        RegisterOwner(owner)
        Try
            ' With no owner, the parameterless overload is used.
            If owner Is Nothing Then
                Return MyBase.ShowDialog()
            End If
            Return MyBase.ShowDialog(owner)
        Finally
            ' In Finally so the owner is unhooked even when ShowDialog throws.
            UnregisterOwner()
        End Try
    End Function

    ''' <summary>
    ''' Shadows the base Owner property and passes reads and writes straight through.
    ''' </summary>
    Public Overridable Shadows Property Owner() As System.Windows.Forms.Form
        Get
            Return MyBase.Owner
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            MyBase.Owner = value
        End Set
    End Property
   
End Class
End Namespace
