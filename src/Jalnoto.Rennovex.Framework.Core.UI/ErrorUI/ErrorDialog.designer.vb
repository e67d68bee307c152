Imports System.ComponentModel

Namespace ErrorUI
   <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
   Partial Class ErrorDialog
      Inherits System.Windows.Forms.Form

      'Form overrides dispose to clean up the component list.
      <System.Diagnostics.DebuggerNonUserCode()> _
      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
         If (disposing AndAlso components IsNot Nothing) Then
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
         Me.components = New System.ComponentModel.Container
         Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ErrorDialog))
         Me.cmExport = New System.Windows.Forms.ContextMenu
         Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
         Me.btOK = New System.Windows.Forms.Button
         Me.gridDetail = New System.Windows.Forms.DataGridView
         Me.txMessage = New System.Windows.Forms.TextBox
         Me.picImage = New System.Windows.Forms.PictureBox
         Me.tvExceptions = New System.Windows.Forms.TreeView
         Me.cmdDown = New System.Windows.Forms.Button
         Me.cmdUp = New System.Windows.Forms.Button
         Me.cmdExport = New System.Windows.Forms.Button
         CType(Me.gridDetail, System.ComponentModel.ISupportInitialize).BeginInit()
         CType(Me.picImage, System.ComponentModel.ISupportInitialize).BeginInit()
         Me.SuspendLayout()
         '
         'btOK
         '
         resources.ApplyResources(Me.btOK, "btOK")
         Me.btOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
         Me.btOK.Name = "btOK"
         '
         'gridDetail
         '
         resources.ApplyResources(Me.gridDetail, "gridDetail")
         Me.gridDetail.AllowUserToAddRows = False
         Me.gridDetail.AllowUserToDeleteRows = False
         Me.gridDetail.AllowUserToOrderColumns = True
         Me.gridDetail.AllowUserToResizeColumns = False
         Me.gridDetail.AllowUserToResizeRows = False
         Me.gridDetail.ColumnHeadersVisible = False
         Me.gridDetail.MultiSelect = False
         Me.gridDetail.Name = "gridDetail"
         Me.gridDetail.ReadOnly = True
         Me.gridDetail.RowHeadersVisible = False
         Me.gridDetail.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
         '
         'txMessage
         '
         resources.ApplyResources(Me.txMessage, "txMessage")
         Me.txMessage.Name = "txMessage"
         Me.txMessage.ReadOnly = True
         '
         'picImage
         '
         resources.ApplyResources(Me.picImage, "picImage")
         Me.picImage.Name = "picImage"
         Me.picImage.TabStop = False
         '
         'tvExceptions
         '
         resources.ApplyResources(Me.tvExceptions, "tvExceptions")
         Me.tvExceptions.Name = "tvExceptions"
         Me.tvExceptions.ShowRootLines = False
         '
         'cmdDown
         '
         Me.cmdDown.FlatStyle = System.Windows.Forms.FlatStyle.System
         resources.ApplyResources(Me.cmdDown, "cmdDown")
         Me.cmdDown.ImeMode = System.Windows.Forms.ImeMode.NoControl
         Me.cmdDown.Name = "cmdDown"
         '
         'cmdUp
         '
         Me.cmdUp.FlatStyle = System.Windows.Forms.FlatStyle.System
         resources.ApplyResources(Me.cmdUp, "cmdUp")
         Me.cmdUp.ImeMode = System.Windows.Forms.ImeMode.NoControl
         Me.cmdUp.Name = "cmdUp"
         '
         'cmdExport
         '
         Me.cmdExport.FlatStyle = System.Windows.Forms.FlatStyle.System
         resources.ApplyResources(Me.cmdExport, "cmdExport")
         Me.cmdExport.ImeMode = System.Windows.Forms.ImeMode.NoControl
         Me.cmdExport.Name = "cmdExport"
         '
         'ErrorDialog
         '
         resources.ApplyResources(Me, "$this")
         Me.Controls.Add(Me.cmdExport)
         Me.Controls.Add(Me.cmdUp)
         Me.Controls.Add(Me.cmdDown)
         Me.Controls.Add(Me.tvExceptions)
         Me.Controls.Add(Me.picImage)
         Me.Controls.Add(Me.txMessage)
         Me.Controls.Add(Me.gridDetail)
         Me.Controls.Add(Me.btOK)
         Me.Name = "ErrorDialog"
         Me.ShowInTaskbar = False
         Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
         CType(Me.gridDetail, System.ComponentModel.ISupportInitialize).EndInit()
         CType(Me.picImage, System.ComponentModel.ISupportInitialize).EndInit()
         Me.ResumeLayout(False)
         Me.PerformLayout()

      End Sub
      Private WithEvents picImage As System.Windows.Forms.PictureBox
      Private WithEvents txMessage As System.Windows.Forms.TextBox
      Private WithEvents btOK As System.Windows.Forms.Button
      Private WithEvents tvExceptions As System.Windows.Forms.TreeView
      Private WithEvents gridDetail As System.Windows.Forms.DataGridView
      Private WithEvents cmExport As System.Windows.Forms.ContextMenu
      Private WithEvents ToolTip As System.Windows.Forms.ToolTip
      Private WithEvents cmdDown As System.Windows.Forms.Button
      Private WithEvents cmdUp As System.Windows.Forms.Button
      Private WithEvents cmdExport As System.Windows.Forms.Button
   End Class
End Namespace
