<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileConfigurationUI
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbFileName = New System.Windows.Forms.Label()
        Me.txFileName = New System.Windows.Forms.TextBox()
        Me.lbPath = New System.Windows.Forms.Label()
        Me.txPath = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbFileName
        '
        Me.lbFileName.AutoSize = True
        Me.lbFileName.Location = New System.Drawing.Point(3, 6)
        Me.lbFileName.Name = "lbFileName"
        Me.lbFileName.Size = New System.Drawing.Size(58, 13)
        Me.lbFileName.TabIndex = 0
        Me.lbFileName.Text = "Dateiname"
        '
        'txFileName
        '
        Me.txFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txFileName.Location = New System.Drawing.Point(70, 3)
        Me.txFileName.Name = "txFileName"
        Me.txFileName.Size = New System.Drawing.Size(277, 20)
        Me.txFileName.TabIndex = 1
        '
        'lbPath
        '
        Me.lbPath.AutoSize = True
        Me.lbPath.Location = New System.Drawing.Point(3, 32)
        Me.lbPath.Name = "lbPath"
        Me.lbPath.Size = New System.Drawing.Size(29, 13)
        Me.lbPath.TabIndex = 2
        Me.lbPath.Text = "Pfad"
        '
        'txPath
        '
        Me.txPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txPath.Location = New System.Drawing.Point(70, 29)
        Me.txPath.Name = "txPath"
        Me.txPath.Size = New System.Drawing.Size(241, 20)
        Me.txPath.TabIndex = 3
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(317, 28)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(30, 22)
        Me.cmdBrowse.TabIndex = 4
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'FileConfigurationUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txPath)
        Me.Controls.Add(Me.lbPath)
        Me.Controls.Add(Me.txFileName)
        Me.Controls.Add(Me.lbFileName)
        Me.Name = "FileConfigurationUI"
        Me.Size = New System.Drawing.Size(350, 56)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lbFileName As System.Windows.Forms.Label
    Private WithEvents txFileName As System.Windows.Forms.TextBox
    Private WithEvents lbPath As System.Windows.Forms.Label
    Private WithEvents txPath As System.Windows.Forms.TextBox
    Private WithEvents cmdBrowse As System.Windows.Forms.Button

End Class
