Imports System
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports System.Data
Imports Jalnoto.Rennovex.Framework.Core.UI.Model

Namespace ErrorUI
   ''' <summary>RennovexErrorDialog</summary>
   ''' <remarks></remarks>
   Public Class ErrorDialog
      Inherits Form

#Region "Constants"

      ''' <summary>Defines the base dialog height without dataset</summary>
      ''' <remarks></remarks>
      Private Const BASE_DIALOG_HEIGHT As Integer = 166

      ''' <summary>
      ''' Passed to GetFontWidthPixels; ResizeDialog rounds the message width down to a multiple of
      ''' the returned pixel width.
      ''' </summary>
      Private Const CONST_COLUMN_WIDTH As Integer = 100

#End Region

#Region "Constructors"

      ''' <summary>
      ''' The handler list is created once and shared by every dialog, so a registration affects all
      ''' later dialogs. List access is not synchronised.
      ''' </summary>
      Shared Sub New()

         ' Load the export objects
         m_ExportHandler = New List(Of IErrorExport)
         m_ExportHandler.Add(New ClipboardExport)
         m_ExportHandler.Add(New SmtpExport)

      End Sub

      ''' <summary>
      ''' Instances are only created through ShowError.
      ''' </summary>
      Private Sub New()
         InitializeComponent()
      End Sub

#End Region

#Region "Static variables"

      ''' <summary>Contains the list of export handlers available</summary>
      ''' <remarks></remarks>
      Private Shared m_ExportHandler As List(Of IErrorExport)

#End Region

#Region "Variables"

      Private m_Exception As Exception
      Private m_Data As DataSet
      Private m_ExpandedHeight As Integer
      Private m_CollapsedHeight As Integer
      Private m_MinWidth As Integer
      Private m_MinMessageSize As Size

#End Region

#Region "Public Events"

      Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
         MyBase.OnLoad(e)

         ' Save the default size
         Dim textArea As New Drawing.Rectangle
         ' Sizes are captured after base OnLoad from the designer layout; until then
         ' m_ExpandedHeight and m_CollapsedHeight are zero.
         m_MinWidth = Me.Width
         m_ExpandedHeight = Me.Height
         ' Controls(Count - 1) is btOK, the last control added in InitializeComponent, so the
         ' collapsed form ends just below the OK button. Adding controls in a different order
         ' changes this. Example: btOK.Bottom 120 plus 39 pixels of title bar and borders gives
         ' 159.
         m_CollapsedHeight = Me.Controls(Me.Controls.Count - 1).Bottom + (Me.Height - Me.ClientSize.Height)

         ' Save the miminal message size, and retreive the initial message control size
         m_MinMessageSize = txMessage.Size
         ' Retreive the real size of the message box
         textArea = txMessage.DisplayRectangle
         ' Retreive the size required to display the first line of the message box
         Dim lineHeight As Integer
         If (txMessage.Lines.Length > 0) Then
            lineHeight = TextRenderer.MeasureText(txMessage.Lines(0), txMessage.Font).Height
         Else
            ' An empty message is measured with "A" so the minimum still allows two lines.
            lineHeight = TextRenderer.MeasureText("A", txMessage.Font).Height
         End If
         ' Two text lines plus the box's non-text border, minus 1. Example: lineHeight 13, Height 20,
         ' DisplayRectangle.Height 16 gives 2*13 + 4 - 1 = 29.
         m_MinMessageSize = New Size(textArea.Width, 2 * lineHeight + (txMessage.Height - textArea.Height) - 1)
         ' Set the tab indexing
         tvExceptions.TabIndex = 1
         Me.txMessage.GetNextControl(Me.tvExceptions, True)

         Me.txMessage.Focus()

         ' Check if the dataset have to be shown
         Me.ShowDetails = (Not m_Exception Is Nothing)

      End Sub

      ''' <summary>
      ''' KeyPreview is not set, so the form only sees keys that no child control handles.
      ''' </summary>
      Private Sub ErrorDialog_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown

         ' Close the dialog on escape
         Select Case e.KeyCode

            Case Keys.ControlKey

            Case Keys.Escape
               ' Dispose closes and releases the form at once; this instance cannot be shown
               ' again.
               Me.Dispose()
         End Select

      End Sub

      ''' <summary>
      ''' The root "Exception trace" node has no Tag, so selecting it passes Nothing and
      ''' UpdateExceptionData falls back to m_Exception.
      ''' </summary>
      Private Sub tvExceptions_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvExceptions.AfterSelect

         ' Retrieve the selected node
         Dim node As TreeNode = e.Node
         If (node Is Nothing) Then
            Exit Sub
         End If

         ' Update control
         UpdateExceptionData(DirectCast(node.Tag, Exception))

      End Sub

      ''' <summary>
      ''' One handler serves the text box, tree and grid, so Ctrl+C copies the whole chain from any
      ''' of them. Handled = True stops the text box from copying only its selected text.
      ''' </summary>
      Private Sub txMessage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txMessage.KeyDown, tvExceptions.KeyDown, gridDetail.KeyDown

         ' Copy the details or close the dialog
         Select Case e.KeyCode
            Case Keys.C
               If (e.Control) Then
                  ' Handling handle
                  CopyAllToClipboard()
                  e.Handled = True
               End If
            Case Keys.Escape
               Me.Dispose()
         End Select

      End Sub

      ''' <summary>OK closes the dialog also when it is shown modeless (without an owner).</summary>
      Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
         Me.Close()
      End Sub

      Private Sub Down_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDown.Click
         ' Down grows and Up shrinks only the height, by BASE_DIALOG_HEIGHT per click.
         ChangeSize(0, BASE_DIALOG_HEIGHT)
      End Sub

      Private Sub Up_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUp.Click
         ChangeSize(0, -BASE_DIALOG_HEIGHT)
      End Sub

      ''' <summary>Handle clicking on a handler. If more than one handler is avalable a menu is shown</summary>
      ''' <param name="sender">Object that started the event</param>
      ''' <param name="e">Arguments</param>
      ''' <remarks></remarks>
      Private Sub Handler_Click(ByVal sender As Object, ByVal e As System.EventArgs)
         ' Only Export_Click attaches this handler, always to a HandlerMenuItem.
         Dim menuItem As HandlerMenuItem = DirectCast(sender, HandlerMenuItem)

         ' Use the current hadler to display the details
         If (menuItem.ExportHandler.Export(Me, m_Data, m_Exception)) Then
            Me.Dispose()
         End If
      End Sub

      Private Sub Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExport.Click

         ' Rebuild the menu of the export handlers
         cmExport.MenuItems.Clear()
         Dim handler As IErrorExport
         For Each handler In m_ExportHandler
            ' Create the menu item with its event handler
            Dim mi As New HandlerMenuItem(handler.DisplayText, AddressOf Me.Handler_Click, handler)
            cmExport.MenuItems.Add(mi)
         Next
         CheckMenuItems()
         ' Opens the menu directly below the button.
         cmExport.Show(cmdExport, New Drawing.Point(0, cmdExport.Height))
      End Sub

      Private Sub txMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txMessage.TextChanged

         ResizeDialog()

      End Sub

#End Region

#Region "Properties"

      ''' <summary>
      ''' Setting this clears the tree view through DisplayException, so it must be set before any
      ''' nodes are added.
      ''' </summary>
      Public Property Exception() As Exception
         Get
            Return Me.m_Exception
         End Get
         Set(ByVal value As Exception)
            Me.m_Exception = value
            UpdateGeneralData()
            DisplayException()
         End Set
      End Property

      Public Property ShowDetails() As Boolean
         Get
            Return Me.tvExceptions.Visible
         End Get
         Set(ByVal value As Boolean)

            ' Show the details
            If (value) Then
               ' Check required action
               If (Me.Height <> m_ExpandedHeight) Then
                  Me.Height = m_ExpandedHeight
               End If
            Else
               ' Check required action
               If (Me.Height <> m_CollapsedHeight) Then
                  Me.Height = m_CollapsedHeight
               End If
            End If

            ' Enable disable dataset
            Me.cmdExport.Enabled = value
            Me.cmdUp.Visible = value
            Me.cmdDown.Visible = value
            Me.tvExceptions.Visible = value
         End Set
      End Property


#End Region


#Region "Public Methods"

      ''' <summary>Show an error dialog regarding an error</summary>
      ''' <param name="ex">Exception to be used</param>
      ''' <remarks></remarks>
      Public Shared Sub ShowError(ByVal ex As System.Exception)
         ShowError(Nothing, Nothing, Nothing, ex)
      End Sub

      ''' <summary>Show an error dialog regarding an error</summary>
      ''' <param name="msg">Message to be shown in the screen</param>
      ''' <param name="ex">Exception to be used</param>
      ''' <remarks></remarks>
      Public Shared Sub ShowError(ByVal msg As String, ByVal ex As System.Exception)
         ShowError(Nothing, Nothing, msg, ex)
      End Sub

      ''' <summary>Show an error dialog regarding an error</summary>
      ''' <param name="title">Tile of the screen</param>
      ''' <param name="msg">Message to be shown in the screen</param>
      ''' <param name="ex">Exception to be used</param>
      Public Shared Sub ShowError(ByVal title As String, ByVal msg As String, ByVal ex As System.Exception)
         ShowError(Nothing, title, msg, ex)
      End Sub

      ''' <summary>Show an error dialog regarding an error</summary>
      ''' <param name="owner">Owner windows if the screen is a modal. Nothing if not modal</param>
      ''' <param name="msg">Message to be shown in the screen</param>
      ''' <param name="title">Tile of the screen</param>
      ''' <param name="ex">Exception to be used</param>
      Public Shared Sub ShowError(ByVal owner As IWin32Window, ByVal title As String, ByVal msg As String, ByVal ex As System.Exception)
         ' Create the dialog
         Dim frm As New ErrorDialog

         ' Define the message, the exception and the data the exports write
         frm.m_Exception = ex
         frm.m_Data = BuildDataSet(ex)
         frm.txMessage.Text = BuildErrorMessage(msg, ex, ex)

         ' Build the exception tree
         Dim parent As TreeNode = frm.tvExceptions.Nodes.Add("Exception trace")
         ' Each inner exception becomes the child of the previous one, so the tree depth equals
         ' the chain length. A Nothing exception leaves only the root node.
         While (Not ex Is Nothing)
            ' Process the node till the dummy one has been added
            Dim node As TreeNode = frm.BuildNodesFromException(ex)
            parent.Nodes.Add(node)

            parent = node
            ex = ex.InnerException
         End While

         ' Set the first node as selected node
         frm.tvExceptions.SelectedNode = parent
         frm.tvExceptions.ExpandAll()

         ' Define the title and the message
         If (String.IsNullOrEmpty(title) = False) Then
            frm.Text = title
         End If

         ' Without an owner the form is modeless and ShowError returns at once; with one it blocks
         ' until the form closes, and is disposed then, as closing does not dispose a modal form.
         If (owner Is Nothing) Then
            frm.Show()
         Else
            ' Show the screen
            frm.ShowDialog(owner)
            frm.Dispose()
         End If

      End Sub

      ''' <summary>Registers a new export handler to be used by the class</summary>
      ''' <param name="handler">Handler to be added to the registered export handles</param>
      ''' <remarks></remarks>
      Public Shared Sub RegisterExportHandler(ByVal handler As IErrorExport)
         ' There is no duplicate check; a handler registered twice appears twice in the menu.
         m_ExportHandler.Add(handler)
      End Sub

      ''' <summary>Unregister an export handler</summary>
      ''' <param name="handler">Handler to be uinstalled</param>
      ''' <remarks></remarks>
      Public Shared Sub UnregisterExportHandler(ByVal handler As IErrorExport)
         ' Iterates backwards so RemoveAt does not skip an entry, and removes every entry equal to
         ' handler.
         For i As Integer = m_ExportHandler.Count - 1 To 0 Step -1
            If (m_ExportHandler(i).Equals(handler)) Then
               m_ExportHandler.RemoveAt(i)
            End If
         Next
      End Sub

      ''' <summary>List all the registered handlers</summary>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Public Shared Function ListExportHandlers() As IEnumerator(Of IErrorExport)
         ' The enumerator runs over the live list; registering or unregistering during enumeration
         ' makes the next MoveNext throw InvalidOperationException.
         Return m_ExportHandler.GetEnumerator
      End Function
#End Region

#Region "Private methods"

      ''' <summary>Build the error message from the exceptio nlisted</summary>
      ''' <param name="msg">Original message</param>
      ''' <param name="exOrg">Original exception, used to retreive the custom message</param>
      ''' <param name="ex">Exception where the message should be retreived from</param>
      ''' <returns></returns>
      ''' <remarks></remarks>
      Private Shared Function BuildErrorMessage(ByVal msg As String, ByVal exOrg As System.Exception, ByVal ex As System.Exception) As String
         ' Without an exception only the message is left
         If (ex Is Nothing) Then
            Return CStr(IsNull(msg, ""))
         End If
         ' Without a message the exception's own message is shown
         If (String.IsNullOrEmpty(msg)) Then
            Return ex.Message
         End If
         ' The custom message comes first, the exception's message follows when it adds something
         If (String.IsNullOrEmpty(ex.Message) OrElse msg.Contains(ex.Message)) Then
            Return msg
         End If
         Return msg & Environment.NewLine & ex.Message
      End Function

      ''' <summary>Builds the data the exports write: one table of properties per exception of the chain</summary>
      ''' <param name="ex">Outermost exception</param>
      ''' <returns>DataSet, empty when ex is Nothing</returns>
      Private Shared Function BuildDataSet(ByVal ex As System.Exception) As DataSet
         Dim ds As New DataSet("ErrorReport")
         Dim level As Integer = 0
         While (Not ex Is Nothing)
            Dim dt As DataTable = ErrorHelper.CreateDataTable(ex)
            ' Two exceptions of one type in the chain need distinct table names
            If (ds.Tables.Contains(dt.TableName)) Then
               dt.TableName = String.Format("{0}_{1}", dt.TableName, level)
            End If
            ds.Tables.Add(dt)
            level += 1
            ex = ex.InnerException
         End While
         Return ds
      End Function

      Private Sub UpdateGeneralData()
         ' Check if the dataset has been created without error, or it has been 
         Me.ShowDetails = (Not m_Exception Is Nothing)

         ' Do nothing if the dataset has not been created
         If (m_Exception Is Nothing) Then
            ' Clear the properties
            gridDetail.DataSource = Nothing
         Else

            UpdateExportHandler()
         End If
      End Sub

      ''' <summary>Display the exception details</summary>
      ''' <param name="ex">Exception det</param>
      ''' <remarks>An exception is pased here from the "SetException function.
      ''' In this case the exception have to be showed, 
      ''' In other case the "Me.m_Exception will be used"</remarks>
      Private Sub UpdateExceptionData(ByVal ex As System.Exception)
         Dim dt As DataTable

         If (ex Is Nothing) Then
            dt = ErrorHelper.CreateDataTable(Me.m_Exception)
         Else
            dt = ErrorHelper.CreateDataTable(ex)
         End If

         ' Show the data, if the datatable hass to be shown
         gridDetail.DataSource = dt

         UpdateExportHandler()
      End Sub

      ''' <summary>Update the export handler</summary>
      ''' <remarks></remarks>
      Private Sub UpdateExportHandler()
         ' Check if export is enabled
         Dim hasData As Boolean = (gridDetail.DataSource Is Nothing = False)

         ' Enable disable the menu
         If (hasData = False OrElse m_ExportHandler.Count <= 0) Then
            If (cmdExport.Enabled) Then
               cmdExport.Enabled = False
            End If
         Else
            ' Update menu
            If (cmdExport.Enabled = False) Then
               cmdExport.Enabled = True
            End If
         End If
      End Sub

      Private Function BuildNodesFromException(ByVal ex As System.Exception) As TreeNode
         Dim node As TreeNode

         ' Create a new node
         node = New TreeNode

         ' Check if the object is of a well defined type
         node.ImageIndex = 0
         ' The node shows the short type name; the exception itself is kept in Tag for selection
         ' and copying.
         node.Text = ex.GetType.Name
         node.Tag = ex

         Return node
      End Function

      Private Sub DisplayException()
         DisplayException(Me.m_Exception)
      End Sub

      ''' <summary>Displays the exception
      ''' </summary>
      ''' <param name="ex">
      ''' Exception to be displayed
      ''' </param>
      ''' <remarks>
      ''' </remarks>
      Private Sub DisplayException(ByVal ex As System.Exception)
         ' Clear the previously selected node
         Me.tvExceptions.Nodes.Clear()
         CheckMenuItems()
      End Sub

      Private Sub CheckMenuItems()
         For Each mi As MenuItem In Me.cmExport.MenuItems
            Dim handlerItem As HandlerMenuItem = TryCast(mi, HandlerMenuItem)
            If (Not handlerItem Is Nothing) Then
               mi.Enabled = handlerItem.ExportHandler.AllowExport(m_Data, m_Exception)
            End If
         Next
      End Sub

      ''' <summary>Checks if the information in the explorer window should be copied
      ''' added to the clipboard</summary>
      ''' <returns>Boolean</returns>
      Private Function ShouldCopyToClipboard() As Boolean

         ' Check if the tree view is visible or not
         Return (Me.tvExceptions.Visible AndAlso _
                 Me.tvExceptions.Nodes Is Nothing = False AndAlso _
                 Me.tvExceptions.Nodes.Count > 0)

      End Function

      ''' <summary>Copies the information of the selected exception
      ''' to the clipboard</summary>
      Private Sub CopyAllToClipboard()

         ' Check if data has to be copied to the clipboard
         If (ShouldCopyToClipboard()) Then

            Dim exporter As XmlExport = Nothing

            Try

               ' Show the data and retreive them
               Dim node As TreeNode = Me.tvExceptions.SelectedNode

               ' Convert the data
               exporter = New XmlExport

               ' Convert the data
               exporter.CopyToClipboard(ErrorHelper.CreateString(DirectCast(node.Tag, Exception), True))

            Catch

            Finally

            End Try
         End If

      End Sub

      ''' <summary>Eventually returns the default object if the sender is nothing or empty string</summary>
      ''' <param name="obj">Object to be checked</param>
      ''' <param name="defaultObject">Value to be used if the defined value is empty</param>
      ''' <returns>Object, if set of the default object, if the defined object is nothing</returns>
      ''' <remarks></remarks>
      Private Shared Function IsNull(ByVal obj As Object, ByVal defaultObject As Object) As Object
         Return Jalnoto.Rennovex.Framework.Core.CommonUIOperation.IsNull(obj, defaultObject)
      End Function

      ''' <summary>Do the dialog resizing</summary>
      ''' <remarks></remarks>
      Private Sub ResizeDialog()

         Static busy As Boolean

         ' BUGZ 1709: Termination of the procedure, when a call is made to this
         ' even inside the event itself
         If (busy) Then
            Return
         End If
         ' Before OnLoad measured the layout there is no minimal size to work from
         If (m_MinMessageSize.IsEmpty) Then
            Return
         End If
         busy = True
         Try

            Dim newSize As Drawing.Size = m_MinMessageSize
            Dim columnWidth As Integer

            ' Check if the message box is empty
            If (String.IsNullOrEmpty(txMessage.Text)) Then
               newSize = m_MinMessageSize
            Else
               ' Calculate the dimension occupied by the text
               newSize = TextRenderer.MeasureText(txMessage.Text, txMessage.Font, m_MinMessageSize, TextFormatFlags.LeftAndRightPadding Or TextFormatFlags.WordBreak)

               ' Check if the dimension have to be fetched
               If (newSize.Width >= m_MinMessageSize.Width) Then
                  columnWidth = CommonUIOperation.GetFontWidthPixels(txMessage.Font, CONST_COLUMN_WIDTH)
                  ' Integer division rounds down to whole column widths. Example: columnWidth 700 and a
                  ' measured width of 1450 give 1400.
                  newSize.Width = (newSize.Width \ columnWidth) * columnWidth
               Else
                  newSize.Width = m_MinMessageSize.Width
               End If
            End If

            ' Check if the new width is less than the old one
            If (newSize.Height < m_MinMessageSize.Height) Then
               ' Reset the height
               newSize.Height = m_MinMessageSize.Height
            End If

            ' Check the new dimension. Resize the form if required
            Dim oldSize As Drawing.Size = New Drawing.Size(txMessage.Width - 1, txMessage.Height - 1)

            ' Check if the form should be enlarged
            ChangeSize((newSize.Width - oldSize.Width), (newSize.Height - oldSize.Height))
         Finally
            ' Reset in Finally so an exception during resizing does not block all later resizes.
            busy = False
         End Try
      End Sub

      ''' <summary>Do the dialog resizing</summary>
      ''' <remarks></remarks>
      Private Sub ChangeSize(ByVal deltaX As Integer, ByVal deltaY As Integer)
         ' Check if the form should be enlarged
         If (deltaX <> 0) Then

            ' Resize the box only when the new size is greater than the one required
            Me.Width += deltaX
            ChangeControlSize(txMessage, deltaX)
            ChangeControlSize(Me.gridDetail, deltaX)
            ChangeControlSize(Me.tvExceptions, deltaX)
         End If


         ' Check if the form should be enlarged
         If (deltaY <> 0) Then
            ' Resize the box only when the new size is greater than the one required
            Me.Height += deltaY
            ChangeControlSize(Me.tvExceptions, deltaY)
            ChangeControlSize(Me.gridDetail, deltaY)
         End If
      End Sub

      ''' <summary>Change the size of a control</summary>
      ''' <param name="ctrl">Control to be resized</param>
      ''' <param name="deltaY">Delta to be changed to the control size</param>
      ''' <remarks></remarks>
      Private Shared Sub ChangeControlSize(ByVal ctrl As Control, ByVal deltaY As Integer)
         ' Resize with according to the delta
         ctrl.Height += deltaY
      End Sub

#End Region

#Region "Private Classes"

      ''' <summary>Holds information for a given handler</summary>
      ''' <remarks></remarks>
      Private Class HandlerMenuItem : Inherits MenuItem

         ''' <summary>
         ''' Holds the handler so Handler_Click can reach it from the clicked item.
         ''' </summary>
         Private m_Handler As IErrorExport

         Public ReadOnly Property ExportHandler() As IErrorExport
            Get
               Return m_Handler
            End Get
         End Property

         ''' <summary>Constructor</summary>
         ''' <param name="text">Text to be used</param>
         ''' <param name="onClick">Handler for the event</param>
         ''' <param name="handler">Handler used to process the data</param>
         ''' <remarks></remarks>
         Public Sub New(ByVal text As String, ByVal onClick As EventHandler, ByVal handler As IErrorExport)
            MyBase.New(text, onClick)
            m_Handler = handler
         End Sub

      End Class

#End Region

   End Class

End Namespace
