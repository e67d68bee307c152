Namespace DefaultUI

    ''' <summary>
    ''' Small prompt that asks for one line of text, e.g. the name of a new profile.
    ''' </summary>
    Friend Class NameInputDialog
        Inherits Form

        Private WithEvents lbText As Label
        Private WithEvents txValue As TextBox
        Private WithEvents cmdOK As Button
        Private WithEvents cmdCancel As Button

        Public Sub New()
            Me.lbText = New Label()
            Me.txValue = New TextBox()
            Me.cmdOK = New Button()
            Me.cmdCancel = New Button()
            ' Layout is suspended while the child controls are positioned. It resumes with False,
            ' so no layout pass runs for each property and none is forced at the end.
            Me.SuspendLayout()
            Me.lbText.Location = New Point(12, 9)
            Me.lbText.Size = New Size(360, 40)
            Me.lbText.Name = "lbText"
            Me.txValue.Location = New Point(12, 52)
            Me.txValue.Size = New Size(360, 20)
            Me.txValue.Name = "txValue"
            Me.cmdOK.Location = New Point(216, 82)
            Me.cmdOK.Size = New Size(75, 23)
            Me.cmdOK.Text = "OK"
            Me.cmdOK.Name = "cmdOK"
            ' Clicking a button that has a DialogResult closes the modal dialog with that value,
            ' so neither button needs a Click handler.
            Me.cmdOK.DialogResult = DialogResult.OK
            Me.cmdCancel.Location = New Point(297, 82)
            Me.cmdCancel.Size = New Size(75, 23)
            Me.cmdCancel.Text = "Cancel"
            Me.cmdCancel.Name = "cmdCancel"
            Me.cmdCancel.DialogResult = DialogResult.Cancel
            ' Enter triggers OK and Esc triggers Cancel, even while the caret is in the text box.
            Me.AcceptButton = Me.cmdOK
            Me.CancelButton = Me.cmdCancel
            ' 384 wide leaves a 12 px margin on each side of the 360 px label and text box. Cancel
            ' ends at 297 + 75 = 372, also 12 px from the edge.
            Me.ClientSize = New Size(384, 114)
            Me.Controls.Add(Me.lbText)
            Me.Controls.Add(Me.txValue)
            Me.Controls.Add(Me.cmdOK)
            Me.Controls.Add(Me.cmdCancel)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Name = "NameInputDialog"
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Shows the prompt; returns the entered text, or Nothing when it is cancelled.
        ''' </summary>
        Public Shared Function Ask(ByVal owner As IWin32Window, ByVal text As String, ByVal title As String, ByVal value As String) As String
            Using dlg As New NameInputDialog
                dlg.Text = title
                dlg.lbText.Text = text
                dlg.txValue.Text = value
                ' The preset value is selected so that typing replaces it.
                dlg.txValue.SelectAll()
                ' Any result but OK gives Nothing, which a caller can tell apart from an empty
                ' entry. That includes closing the window by its title bar. The text is read
                ' before End Using disposes the form.
                If dlg.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
                Return dlg.txValue.Text
            End Using
        End Function

    End Class

End Namespace
