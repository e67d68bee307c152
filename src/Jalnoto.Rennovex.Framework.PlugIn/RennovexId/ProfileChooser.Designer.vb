Namespace RennovexId
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileChooser
    Inherits Jalnoto.Rennovex.Framework.Core.UI.DefaultUI.BaseDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbProfiles = New System.Windows.Forms.ComboBox()
        Me.panelButtonLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.picImage = New System.Windows.Forms.PictureBox()
        Me.wbDescription = New System.Windows.Forms.WebBrowser()
        Me.panelButtonLayout.SuspendLayout()
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cbProfiles
        '
        Me.cbProfiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbProfiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbProfiles.FormattingEnabled = True
        Me.cbProfiles.Location = New System.Drawing.Point(6, 6)
        Me.cbProfiles.Name = "cbProfiles"
        Me.cbProfiles.Size = New System.Drawing.Size(415, 21)
        Me.cbProfiles.TabIndex = 0
        '
        'panelButtonLayout
        '
        Me.panelButtonLayout.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.panelButtonLayout.AutoSize = True
        Me.panelButtonLayout.ColumnCount = 2
        Me.panelButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.panelButtonLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.panelButtonLayout.Controls.Add(Me.cmdOK, 0, 0)
        Me.panelButtonLayout.Controls.Add(Me.cmdCancel, 1, 0)
        Me.panelButtonLayout.Location = New System.Drawing.Point(159, 284)
        Me.panelButtonLayout.Name = "panelButtonLayout"
        Me.panelButtonLayout.RowCount = 1
        Me.panelButtonLayout.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.panelButtonLayout.Size = New System.Drawing.Size(180, 29)
        Me.panelButtonLayout.TabIndex = 22
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(3, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(84, 23)
        Me.cmdOK.TabIndex = 17
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(93, 3)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(84, 23)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Abbrechen"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'picImage
        '
        Me.picImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picImage.Location = New System.Drawing.Point(6, 33)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(415, 245)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picImage.TabIndex = 21
        Me.picImage.TabStop = False
        '
        'wbDescription
        '
        Me.wbDescription.AllowNavigation = False
        Me.wbDescription.Location = New System.Drawing.Point(6, 284)
        Me.wbDescription.Name = "wbDescription"
        Me.wbDescription.Size = New System.Drawing.Size(24, 29)
        Me.wbDescription.TabIndex = 23
        Me.wbDescription.TabStop = False
        Me.wbDescription.Visible = False
        '
        'ProfileChooser
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(427, 313)
        Me.Controls.Add(Me.wbDescription)
        Me.Controls.Add(Me.panelButtonLayout)
        Me.Controls.Add(Me.picImage)
        Me.Controls.Add(Me.cbProfiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ProfileChooser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Profil auswählen"
        Me.panelButtonLayout.ResumeLayout(False)
        CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cbProfiles As System.Windows.Forms.ComboBox
    Private WithEvents panelButtonLayout As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents picImage As System.Windows.Forms.PictureBox
    Private WithEvents wbDescription As System.Windows.Forms.WebBrowser
End Class
End Namespace
