Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BaseForm
    Inherits BaseWindow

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
        Me.components = New System.ComponentModel.Container
        Me.ssMain = New System.Windows.Forms.StatusStrip
        Me.tslState = New System.Windows.Forms.ToolStripStatusLabel
        Me.tslProgressPlaceholder = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsProgress = New System.Windows.Forms.ToolStripProgressBar
        Me.tslDate = New System.Windows.Forms.ToolStripStatusLabel
        Me.tmDate = New System.Windows.Forms.Timer(Me.components)
        Me.ssMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ssMain
        '
        Me.ssMain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslState, Me.tslProgressPlaceholder, Me.tsProgress, Me.tslDate})
        Me.ssMain.Name = "ssMain"
        Me.ssMain.TabIndex = 0
        '
        'tslState
        '
        Me.tslState.Name = "tslState"
        Me.tslState.Spring = True
        Me.tslState.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslProgressPlaceholder
        '
        Me.tslProgressPlaceholder.AutoSize = False
        Me.tslProgressPlaceholder.Name = "tslProgressPlaceholder"
        Me.tslProgressPlaceholder.Size = New System.Drawing.Size(100, 17)
        '
        'tsProgress
        '
        Me.tsProgress.Name = "tsProgress"
        Me.tsProgress.Size = New System.Drawing.Size(100, 16)
        Me.tsProgress.Visible = False
        '
        'tslDate
        '
        Me.tslDate.Name = "tslDate"
        '
        'tmDate
        '
        Me.tmDate.Enabled = True
        Me.tmDate.Interval = 1000
        AddHandler Me.tmDate.Tick, AddressOf Me.tmDate_Tick
        AddHandler Me.tsProgress.VisibleChanged, AddressOf Me.tsProgress_VisibleChanged
        AddHandler Me.LocationChanged, AddressOf Me.BaseForm_LocationChanged
        '
        'BaseForm
        '
        Me.Controls.Add(Me.ssMain)
        Me.Name = "BaseForm"
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents ssMain As System.Windows.Forms.StatusStrip
    Protected WithEvents tslState As System.Windows.Forms.ToolStripStatusLabel
    Protected WithEvents tslDate As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents tmDate As System.Windows.Forms.Timer
    Private WithEvents tsProgress As System.Windows.Forms.ToolStripProgressBar
    Private WithEvents tslProgressPlaceholder As System.Windows.Forms.ToolStripStatusLabel

End Class
End Namespace
