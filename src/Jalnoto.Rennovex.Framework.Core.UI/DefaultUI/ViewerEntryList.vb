' Shows the entries of an archive's view as a grouped list with icons, and builds that list off
' the UI thread. Setting Archive or one of the Show flags marks the list for a reload and calls
' CheckUI. CheckUI clears the control and has LoadData start a fresh BackgroundWorker. Its DoWork
' filters entries through AcceptEntry and collects items, groups and image keys in an AsyncResult.
' RunWorkerCompleted then swaps these into the control and raises DataLoaded. A second, shared
' worker fills one ImageList used by every instance, guarded by a shared lock.
#Region "Compiler-Dateioptionen"

Option Compare Binary
Option Explicit On
Option Infer Off
Option Strict On

#End Region

#Region "Imports"

Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.ListViewItem

Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core.Interfaces
Imports Jalnoto.Rennovex.Framework.Core.Resources.Resources

Imports EntryType = Jalnoto.Rennovex.Framework.Common.EntryType

#End Region

Namespace DefaultUI

#Region "ViewerEntryList"

Public Class ViewerEntryList
   Inherits ListView
   Implements IViewerEntryList

   #Region "Local Class Cache"

   ''' <summary>
   ''' Carries what the background load builds back to the UI thread through DoWorkEventArgs.Result;
   ''' only Items and Groups are ever filled, so Images stays Nothing.
   ''' </summary>
   Private Structure AsyncResult
      Public Property Items As Collection(Of ListViewItem)
      Public Property Groups As Collection(Of ListViewGroup)
      Public Property Images As ImageList
   End Structure

   #End Region

   #Region "Fields"

   #Region "Local Image Cache"

   ''' <summary>
   ''' Held by the image worker for its whole run and by LoadData while it decides whether to start
   ''' that worker.
   ''' </summary>
   Private Shared m_SyncRoot As New Object
   ''' <summary>
   ''' One 32x32, 32-bit image list shared by all instances; the key "unknown" is added by the
   ''' shared constructor, further icons by UpdateImageCache.
   ''' </summary>
   Private Shared m_ImageCache As New ImageList
   Private Shared m_ImageLoaded As New Dictionary(Of String, String)
   Private Shared WithEvents m_ImageWorker As New BackgroundWorker

   #End Region

   #Region "Data"

   Private m_Archive As Archive

   ''' <summary>
   ''' Filters read by AcceptEntry; all start False, so index, data and annex entries stay hidden
   ''' until their flag is set.
   ''' </summary>
   Private m_ShowIndex As Boolean
   Private m_ShowData As Boolean
   Private m_ShowAnnex As Boolean

   ''' <summary>
   ''' Set by every property setter and cleared by CheckUI once a reload starts; it stays set while
   ''' no archive is present.
   ''' </summary>
   Private m_CheckUI As Boolean
   ''' <summary>
   ''' Replaced by a new worker on every LoadData; because it is WithEvents, the assignment attaches
   ''' the DoWork and RunWorkerCompleted handlers below.
   ''' </summary>
   Private WithEvents m_Worker As BackgroundWorker
   ''' <summary>
   ''' False from LoadData until RunWorkerCompleted has applied the result; WaitForWorker and
   ''' CheckDataLoaded test it.
   ''' </summary>
   Private m_WorkCompleted As Boolean

   Private m_StateUpdating As Boolean

   #End Region

   #End Region

   Shared Sub New()

      With m_ImageCache
         .ColorDepth = ColorDepth.Depth32Bit
         .ImageSize = New Size( 32, 32 )
         .Images.Add( "unknown", My.Resources.DokumentUnbekannt_32 )
      End With

      With m_ImageWorker
         .WorkerReportsProgress = True
         .WorkerSupportsCancellation = False
      End With

   End Sub

   #Region "Interface Events"

   Public Event SelectedEntryChanged As EventHandler Implements IViewerEntryList.SelectedEntryChanged

   Public Event DataLoading As EventHandler Implements IViewerEntryList.DataLoading

   Public Event DataLoaded As EventHandler Implements IViewerEntryList.DataLoaded

   #Region "Class member"

   ''' <summary>
   ''' Raises the <seealso>SelectedEntryChanged</seealso> Event
   ''' </summary>
   ''' <param name="e">An EventArgs</param>
   Protected Overridable Sub OnSelectedEntryChanged( ByVal e As EventArgs )
      RaiseEvent SelectedEntryChanged( Me, e )
   End Sub

   ''' <summary>
   ''' Raises the <seealso>DataLoading</seealso> Event
   ''' </summary>
   ''' <param name="e">An EventArgs</param>
   Protected Overridable Sub OnDataLoading( ByVal e As EventArgs )
      RaiseEvent DataLoading( Me, e )
   End Sub

   ''' <summary>
   ''' Raises the <seealso>DataLoaded</seealso> Event
   ''' </summary>
   ''' <param name="e">An EventArgs</param>
   Protected Overridable Sub OnDataLoaded( ByVal e As EventArgs )
      RaiseEvent DataLoaded( Me, e )
   End Sub

   #End Region

   #End Region

   #Region "Interface properties"

   Public Property SelectedEntry As ArchiveEntry Implements IViewerEntryList.SelectedEntry
      Get
         If Me.SelectedItems.Count > 0 Then
            ' With several items selected only the first is reported; an item whose Tag is not an
            ' ArchiveEntry yields Nothing.
            Return TryCast( Me.SelectedItems( 0 ).Tag, ArchiveEntry )
         End If
         Return Nothing
      End Get
      Set( ByVal value As ArchiveEntry )
         ' Selects by reference, so only the item tagged with this exact entry ends up selected;
         ' every item built by the worker has a non-null Tag, so Nothing deselects all. Each
         ' change raises ItemSelectionChanged and thus SelectedEntryChanged.
         For Each item As ListViewItem In Me.Items
            item.Selected = (item.Tag Is value)
         Next
      End Set
   End Property

   Public Property Archive As Archive Implements IViewerEntryList.Archive
      Get
         Return m_Archive
      End Get
      Set( ByVal value As Archive )
         ' With Nothing, CheckUI skips the reload, so the previous items stay listed and the flag
         ' stays set.
         m_Archive = value
         m_CheckUI = True
         CheckUI()
      End Set
   End Property

   Public Property ShowAnnex As Boolean Implements IViewerEntryList.ShowAnnex
      Get
         Return m_ShowAnnex
      End Get
      Set( ByVal value As Boolean )
         m_ShowAnnex = value
         m_CheckUI = True
         CheckUI()
      End Set
   End Property

   Public Property ShowData As Boolean Implements IViewerEntryList.ShowData
      Get
         Return m_ShowData
      End Get
      Set( ByVal value As Boolean )
         m_ShowData = value
         m_CheckUI = True
         CheckUI()
      End Set
   End Property

   Public Property ShowIndex As Boolean Implements IViewerEntryList.ShowIndex
      Get
         Return m_ShowIndex
      End Get
      Set( ByVal value As Boolean )
         m_ShowIndex = value
         m_CheckUI = True
         CheckUI()
      End Set
   End Property

   Public Overridable Sub WaitForData() Implements IViewerEntryList.WaitForData

      WaitForWorker()

   End Sub

   #End Region

   #Region "Local ImageWorker"

   Private Shared Sub m_ImageWorker_DoWork( ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs ) Handles m_ImageWorker.DoWork

      ' Exceptions from the cache update are swallowed, so a failed icon lookup leaves the cache
      ' partly filled and is reported nowhere.
      SyncLock m_SyncRoot

         Try

            UpdateImageCache()

         Catch

         End Try

      End SyncLock

   End Sub

   Private Shared Sub m_ImageWorker_ProgressChanged( ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs ) Handles m_ImageWorker.ProgressChanged

   End Sub

   #End Region

   #Region "Local Worker"

   ''' <summary>
   ''' Runs on a pool thread; it changes no control and only builds new items and groups inside the
   ''' result.
   ''' </summary>
   Private Sub m_Worker_DoWork( ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs ) Handles m_Worker.DoWork

      Dim worker As BackgroundWorker = DirectCast( sender, BackgroundWorker )
      Dim result As AsyncResult = InitializeResult()

      If (m_Archive IsNot Nothing) AndAlso (m_Archive.View IsNot Nothing) Then

         With m_Archive.View

            If .IsReady Then

               Dim entries As Collection(Of ArchiveEntry)

               entries = New Collection(Of ArchiveEntry)( .Entries )

               For i As Integer = 0 To entries.Count - 1

                  If Not AcceptEntry( entries( i ) ) Then Continue For

                  ' FriendlyName "Report" with Name "r01.dat" shows "Report"; an empty or null
                  ' FriendlyName falls back to "r01.dat".
                  Dim item As New ListViewItem( If( String.IsNullOrEmpty( entries( i ).FriendlyName ), entries( i ).Name, entries( i ).FriendlyName ) )
                  item.Tag = entries( i )
                  item.ImageKey = ImageFromEntry( entries( i ), m_ImageCache )
                  item.Group = GroupFromEntry( entries( i ), result.Groups )
                  result.Items.Add( item )

               Next

            End If

         End With

      End If

      ' A pending cancellation discards the result, and the completed handler then clears the list
      ' without refilling it.
      If worker.CancellationPending Then

         e.Cancel = True

      Else

         e.Result = result

      End If

   End Sub

   Private Sub m_Worker_RunWorkerCompleted( ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs ) Handles m_Worker.RunWorkerCompleted

      ' The disposed worker stays referenced in m_Worker, so WaitForWorker depends on
      ' m_WorkCompleted rather than on the reference.
      m_Worker.Dispose()

      Me.BeginUpdate()

      ' Reading e.Result after a cancellation or an error throws; the If operator evaluates only
      ' the chosen branch, so an empty result is used in those cases.
      Dim result As AsyncResult = If( e.Cancelled OrElse e.Error IsNot Nothing, InitializeResult(), DirectCast( e.Result, AsyncResult ) )

      CleanList( Me.Groups )
      CleanList( Me.Items )

      If Not e.Cancelled AndAlso e.Error Is Nothing Then
         Me.Groups.AddRange( ToArray( result.Groups ) )
         Me.Items.AddRange( ToArray( result.Items ) )
      End If

      Me.LargeImageList = m_ImageCache
      Me.SmallImageList = m_ImageCache

      Me.EndUpdate()

      ' Set before DataLoaded is raised, so a handler that calls WaitForData returns at once.
      m_WorkCompleted = True

      OnDataLoaded( EventArgs.Empty )

   End Sub

   #End Region

   #Region "Class member"

   ''' <summary>
   ''' The function name is the return variable; Nothing gives the structure its default value
   ''' before the collections are created.
   ''' </summary>
   Private Shared Function InitializeResult() As AsyncResult

      InitializeResult = Nothing

      InitializeResult.Items = New Collection(Of ListViewItem)
      InitializeResult.Groups = New Collection(Of ListViewGroup)

   End Function

   ''' <summary>
   ''' Removing from the last index keeps each RemoveAt from shifting the remaining elements; a
   ''' Nothing list is ignored.
   ''' </summary>
   Private Shared Sub CleanList( ByVal list As System.Collections.IList )

      If list IsNot Nothing Then

         Do While (list.Count > 0)

            list.RemoveAt( list.Count - 1 )

         Loop

      End If

   End Sub

   ''' <summary>
   ''' A count of 3 gives array(2) with indexes 0 to 2, a count of 0 gives array(-1), which is
   ''' empty; a Nothing list returns Nothing.
   ''' </summary>
   Private Shared Function ToArray(Of T)(ByVal list As IList(Of T)) As T()

      If list Is Nothing Then

         Return Nothing

      Else

         Dim array( list.Count - 1 ) As T

         For i As Integer = 0 To list.Count - 1

            array( i ) = list.Item( i )

         Next

         Return array

      End If

   End Function

   Private Sub WaitForWorker()

      Do While m_Worker IsNot Nothing AndAlso Not m_WorkCompleted

         ' DoEvents lets RunWorkerCompleted be delivered on this thread, which sets
         ' m_WorkCompleted and ends the loop; other UI events, including reentrant calls into this
         ' control, may run in the meantime.
         Application.DoEvents()

      Loop

   End Sub

   #End Region

   #Region "Class procedures"
   ''' <summary>
   ''' Updates the image cache
   ''' </summary>
   ''' <returns>The number of images added to the cache</returns>
   ''' <remarks></remarks>
   Private Shared Function UpdateImageCache() As Integer

      ' Adds the fallback icon under the prefix, then one icon per key the factory enumerates;
      ' only the per-key additions count toward the returned total.
      Dim factory As MimeTypeFactory = New MimeTypeFactory
      Dim prefix As String = "type"
      Dim added As Integer

      Dim icon As Icon

      ' The default icon, if a icon can't be added
      icon = My.Resources.DokumentUnbekannt_16

      ' Add the default type
      AddUniqueEntry( m_ImageCache, m_ImageLoaded, prefix, icon )

      ' Add each entry
      For Each key As String In factory

         ' Loading the image
         icon = factory.Provide( key ).Logo

         ' Add the entry
         added += AddUniqueEntry( m_ImageCache, m_ImageLoaded, prefix, icon, key )

      Next key

      Return added

   End Function
   #End Region

   #Region "Procedures and functions"

   ''' <summary>
   ''' Indicates the current user interface should be updated
   ''' </summary>
   ''' <remarks></remarks>
   Protected Overridable Sub CheckUI()

      ' Case a reset of the user interface should happen...
      If m_CheckUI AndAlso (m_Archive IsNot Nothing) Then

         ' Resetting
         m_CheckUI = False

         Me.Groups.Clear()
         Me.Items.Clear()
         LoadData()

      End If

   End Sub
   Protected Overridable Sub LoadData()

      ' Informing that data will be loaded
      OnDataLoading( EventArgs.Empty )

      ' Starting to load data...
      m_Worker = New BackgroundWorker
      ' Reset before the run starts, so WaitForWorker waits for this run instead of returning on
      ' an earlier completion.
      m_WorkCompleted = False

      m_Worker.RunWorkerAsync( Me.Archive )

      ' The icons of the entry types are loaded once, in the background.
      SyncLock m_SyncRoot
         ' The image worker holds m_SyncRoot for its whole run, so this check waits for a running
         ' image load to finish before deciding.
         If m_ImageLoaded.Count = 0 AndAlso Not m_ImageWorker.IsBusy Then m_ImageWorker.RunWorkerAsync()
      End SyncLock

   End Sub

   Protected Overridable Sub CheckDataLoaded()

      ' Raises DataLoaded again for a load that has already finished; does nothing while one is
      ' still running.
      If m_WorkCompleted Then OnDataLoaded( EventArgs.Empty )

   End Sub

   ''' <summary>
   ''' Wether an entry should be shown or not
   ''' </summary>
   ''' <param name="entry">The entry to be checked</param>
   ''' <returns>True, if the entry should be accepted, false if not</returns>
   ''' <remarks></remarks>
   Protected Overridable Function AcceptEntry( ByVal entry As ArchiveEntry ) As Boolean
      Select Case entry.Type
         Case EntryType.Index
            Return Me.ShowIndex
         Case EntryType.Data
            Return Me.ShowData
         Case EntryType.Annex
            Return Me.ShowAnnex
      End Select
      ' Entries of any type other than these three are always shown.
      Return True
   End Function

   ''' <summary>
   ''' Returns the key name of the image being used for the entry's icon
   ''' </summary>
   ''' <param name="entry">The entry for being queried</param>
   ''' <returns>The key name of the icon</returns>
   ''' <remarks></remarks>
   Protected Overridable Function ImageFromEntry( ByVal entry As ArchiveEntry, ByVal list As ImageList ) As String
      Return ViewerEntryList.MapEntryType( entry.Type )
   End Function

   ''' <summary>
   ''' Fetches a <seealso cref="ListViewGroup">ListViewGroup</seealso> for the specified entry
   ''' </summary>
   ''' <param name="entry">The entry to be queried</param>
   ''' <param name="list">The provided group list</param>
   ''' <returns>The group if found, null (Nothing) if not</returns>
   ''' <remarks>If the group isn't present, it should be created</remarks>
   Protected Overridable Function GroupFromEntry( ByVal entry As ArchiveEntry, ByVal list As Collection(Of ListViewGroup) ) As ListViewGroup
      ' Groups are keyed by the type's name and searched linearly, so each type gets exactly one
      ' group per load.
      Dim key As String = entry.Type.ToString()
      For Each g As ListViewGroup In list
         If g.Name = key Then Return g
      Next
      Dim title As String
      Select Case entry.Type
         Case EntryType.Index
            title = My.Resources.ViewerEntryList_GroupTitle_Index
         Case EntryType.Annex
            title = My.Resources.ViewerEntryList_GroupTitle_Annex
         ' Data and any other type share the data title, though each type keeps its own key and so
         ' its own group.
         Case Else
            title = My.Resources.ViewerEntryList_GroupTitle_Data
      End Select
      Dim group As New ListViewGroup( key, title )
      list.Add( group )
      Return group
   End Function

   #End Region

   #Region "Event handler"

   Private Sub ViewerEntryList_ItemSelectionChanged( ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs ) Handles Me.ItemSelectionChanged

      OnSelectedEntryChanged( EventArgs.Empty )

   End Sub

   Private Sub ViewerEntryList_VisibleChanged( ByVal sender As Object, ByVal e As System.EventArgs ) Handles Me.VisibleChanged

      ' Applies a reload that is still flagged; CheckUI decides whether anything happens.
      CheckUI()

   End Sub

   Private Shared Function MapEntryType( ByVal type As EntryType ) As String

      ' Keys must match those stored in the shared image list; any type outside these three maps
      ' to "unknown", the key the shared constructor adds.
      Select Case type

         Case Is = EntryType.Index
            Return "type.system"

         Case Is = EntryType.Annex
            Return "type.directory"

         Case Is = EntryType.Data
            Return "type.text/plain"

         Case Else
            Return "unknown"

      End Select

   End Function

   #End Region
End Class

#End Region

End Namespace
