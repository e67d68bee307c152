Imports Jalnoto.Rennovex.Framework.Core.Interfaces

Namespace DefaultUI

    ''' <summary>
    ''' About box of the framework: logo, title, version and description from the AboutDialog_*
    ''' resources.
    ''' </summary>
    Public Class AboutDialog
        Inherits Form
        Implements IAboutDialog

        ''' <summary>
        ''' The controls are created and placed by hand in the constructor, with fixed pixel
        ''' positions inside a 432 by 185 client area.
        ''' </summary>
        Private WithEvents picLogo As PictureBox
        Private WithEvents lbTitle As Label
        Private WithEvents lbVersion As Label
        Private WithEvents txDescription As TextBox
        Private WithEvents cmdOK As Button

        ''' <summary>
        ''' Layout is suspended while the controls are configured, and ResumeLayout(False) ends the
        ''' batch without forcing an immediate layout pass.
        ''' </summary>
        Public Sub New()
            Me.picLogo = New PictureBox()
            Me.lbTitle = New Label()
            Me.lbVersion = New Label()
            Me.txDescription = New TextBox()
            Me.cmdOK = New Button()
            Me.SuspendLayout()
            Me.picLogo.Location = New Point(12, 12)
            Me.picLogo.Size = New Size(96, 96)
            Me.picLogo.SizeMode = PictureBoxSizeMode.Zoom
            Me.picLogo.Name = "picLogo"
            Me.picLogo.Image = My.Resources.RennovexLogo
            Me.lbTitle.Location = New Point(120, 12)
            Me.lbTitle.Size = New Size(300, 20)
            ' The title takes a bold copy of the form's own font, so it follows any font the form
            ' inherits.
            Me.lbTitle.Font = New Font(Me.Font, FontStyle.Bold)
            Me.lbTitle.Name = "lbTitle"
            Me.lbVersion.Location = New Point(120, 36)
            Me.lbVersion.Size = New Size(300, 20)
            Me.lbVersion.Name = "lbVersion"
            Me.txDescription.Location = New Point(120, 60)
            Me.txDescription.Size = New Size(300, 80)
            Me.txDescription.Multiline = True
            Me.txDescription.ReadOnly = True
            ' A read-only, borderless multiline text box looks like a label, but its description
            ' text can still be selected.
            Me.txDescription.BorderStyle = BorderStyle.None
            Me.txDescription.Name = "txDescription"
            Me.cmdOK.Location = New Point(345, 150)
            Me.cmdOK.Size = New Size(75, 23)
            Me.cmdOK.Text = "OK"
            Me.cmdOK.Name = "cmdOK"
            ' The OK button carries DialogResult.OK and is both AcceptButton and CancelButton, so
            ' a click, Enter or Esc each close the modal dialog without a Click handler.
            Me.cmdOK.DialogResult = DialogResult.OK
            Me.AcceptButton = Me.cmdOK
            Me.CancelButton = Me.cmdOK
            Me.ClientSize = New Size(432, 185)
            Me.Controls.Add(Me.picLogo)
            Me.Controls.Add(Me.lbTitle)
            Me.Controls.Add(Me.lbVersion)
            Me.Controls.Add(Me.txDescription)
            Me.Controls.Add(Me.cmdOK)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Name = "AboutDialog"

            ' The version comes from the assembly holding AboutDialog, while the product name
            ' comes from the assembly holding RennovexFramework.
            Dim version As Version = GetType(AboutDialog).Assembly.GetName().Version
            Dim product As String = GetType(RennovexFramework).Assembly.GetName().Name
            ' The product name falls back to the assembly name when that assembly has no
            ' AssemblyProductAttribute; otherwise the first such attribute wins.
            Dim attrs As Object() = GetType(RennovexFramework).Assembly.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)
            If attrs.Length > 0 Then product = CType(attrs(0), System.Reflection.AssemblyProductAttribute).Product
            ' With TabStop off, keyboard focus skips the description and rests on OK.
            Me.txDescription.TabStop = False
            ' AboutDialog_Title is used as a format string with the product as argument {0}; the
            ' bold label repeats the resulting caption.
            Me.Text = String.Format(My.Resources.AboutDialog_Title, product)
            Me.lbTitle.Text = Me.Text
            Me.lbVersion.Text = String.Format(My.Resources.AboutDialog_Version, version)
            Me.txDescription.Text = My.Resources.AboutDialog_Description
            Me.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' The private implementation is reachable only through IAboutDialog.ShowDialog; it opens
        ''' the form modally over the given owner.
        ''' </summary>
        Private Sub ShowAbout(ByVal owner As IWin32Window) Implements IAboutDialog.ShowDialog
            MyBase.ShowDialog(owner)
        End Sub

    End Class

End Namespace
