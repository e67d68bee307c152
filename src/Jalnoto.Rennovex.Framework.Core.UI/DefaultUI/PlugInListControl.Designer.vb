Namespace DefaultUI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlugInListControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.groupList = New System.Windows.Forms.GroupBox()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.listItems = New System.Windows.Forms.ListBox()
        Me.groupDetail = New System.Windows.Forms.GroupBox()
        Me.layoutButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.groupList.SuspendLayout()
        Me.layoutButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupList
        '
        Me.groupList.Controls.Add(Me.cmdUp)
        Me.groupList.Controls.Add(Me.listItems)
        Me.groupList.Controls.Add(Me.groupDetail)
        Me.groupList.Controls.Add(Me.layoutButtons)
        Me.groupList.Controls.Add(Me.cmdDown)
        Me.groupList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.groupList.Location = New System.Drawing.Point(0, 0)
        Me.groupList.Name = "groupList"
        Me.groupList.Size = New System.Drawing.Size(300, 300)
        Me.groupList.TabIndex = 0
        Me.groupList.TabStop = False
        '
        'cmdUp
        '
        Me.cmdUp.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdUp.Location = New System.Drawing.Point(3, 16)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(257, 23)
        Me.cmdUp.TabIndex = 0
        Me.cmdUp.Text = "U&p"
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'listItems
        '
        Me.listItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.listItems.FormattingEnabled = True
        Me.listItems.Location = New System.Drawing.Point(3, 16)
        Me.listItems.Name = "listItems"
        Me.listItems.Size = New System.Drawing.Size(257, 251)
        Me.listItems.TabIndex = 1
        '
        'groupDetail
        '
        Me.groupDetail.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.groupDetail.Location = New System.Drawing.Point(3, 267)
        Me.groupDetail.Name = "groupDetail"
        Me.groupDetail.Size = New System.Drawing.Size(257, 30)
        Me.groupDetail.TabIndex = 1
        Me.groupDetail.TabStop = False
        Me.groupDetail.Visible = False
        '
        'layoutButtons
        '
        Me.layoutButtons.ColumnCount = 2
        Me.layoutButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutButtons.Controls.Add(Me.cmdAdd, 0, 0)
        Me.layoutButtons.Controls.Add(Me.cmdRemove, 1, 0)
        Me.layoutButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.layoutButtons.Location = New System.Drawing.Point(3, 297)
        Me.layoutButtons.Name = "layoutButtons"
        Me.layoutButtons.RowCount = 1
        Me.layoutButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.layoutButtons.Size = New System.Drawing.Size(257, 29)
        Me.layoutButtons.TabIndex = 3
        '
        'cmdAdd
        '
        Me.cmdAdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdAdd.Location = New System.Drawing.Point(3, 3)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(122, 23)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "&Add New"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmdRemove.Location = New System.Drawing.Point(131, 3)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(123, 23)
        Me.cmdRemove.TabIndex = 2
        Me.cmdRemove.Text = "Re&move"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.cmdDown.Location = New System.Drawing.Point(3, 4)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(257, 23)
        Me.cmdDown.TabIndex = 2
        Me.cmdDown.Text = "Do&wn"
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'PlugInListControl
        '
        Me.Controls.Add(Me.groupList)
        Me.Name = "PlugInListControl"
        Me.Size = New System.Drawing.Size(300, 300)
        Me.groupList.ResumeLayout(False)
        Me.layoutButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents groupList As System.Windows.Forms.GroupBox
    Private WithEvents cmdUp As System.Windows.Forms.Button
    Private WithEvents listItems As System.Windows.Forms.ListBox
    Private WithEvents groupDetail As System.Windows.Forms.GroupBox
    Private WithEvents layoutButtons As System.Windows.Forms.TableLayoutPanel
    Private WithEvents cmdRemove As System.Windows.Forms.Button
    Private WithEvents cmdDown As System.Windows.Forms.Button
    Private WithEvents cmdAdd As System.Windows.Forms.Button

End Class
End Namespace
