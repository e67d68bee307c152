Imports System.Xml.Serialization
Imports System.IO
Imports System.ComponentModel
Imports Jalnoto.Rennovex.Framework.Common
Imports Jalnoto.Rennovex.Framework.Core

Namespace Model
   ''' <summary>Contains the business data related to the ArchiveReport screen</summary>
   ''' <remarks></remarks>
   Public Class ArchiveViewerDialogModel : Inherits BaseModel
      Implements IDisposable

#Region "Variables"
      Private m_Archive As Jalnoto.Rennovex.Framework.Common.Archive
      Private m_ArchiveLoaded As Jalnoto.Rennovex.Framework.Common.Archive
      Private m_DataTransformer As DataTransformer
      Private m_TempPath As String
      Private m_LastFile As String
#End Region

#Region "Constructors"

      Public Sub New(ByVal framework As RennovexFramework)
         MyBase.New(framework)
      End Sub

      ''' <summary>
      ''' The viewer's model for arch (may be Nothing); the preview file is written below tempPath.
      ''' </summary>
      Public Sub New(ByVal framework As RennovexFramework, ByVal arch As Jalnoto.Rennovex.Framework.Common.Archive, ByVal tempPath As String)
         Me.New(framework)
         m_TempPath = tempPath
         If Not String.IsNullOrEmpty(tempPath) Then Directory.CreateDirectory(tempPath)
         m_Name = Path.Combine(If(tempPath, Path.GetTempPath()), "ArchiveViewer.html")
         m_Options.Archive = arch
         m_Archive = arch
         If arch IsNot Nothing Then m_DataTransformer = New SaxTransformer(arch)
      End Sub

#End Region

#Region "Properties"

      Public Overridable Property Archive() As Jalnoto.Rennovex.Framework.Common.Archive
         <System.Diagnostics.DebuggerStepThrough()> _
         Get
            Return Me.m_Archive
         End Get
         Set(ByVal value As Jalnoto.Rennovex.Framework.Common.Archive)
            Me.m_Archive = value
            m_Options.Archive = value
            Me.Entry = Nothing
            If m_DataTransformer IsNot Nothing Then m_DataTransformer.Dispose()
            m_DataTransformer = If(value Is Nothing, Nothing, New SaxTransformer(value))
            OnPropertyChanged("Archive")
         End Set
      End Property

      Public Overridable Property ArchivePath() As String
         <System.Diagnostics.DebuggerStepThrough()> _
         Get
            ' Returns Nothing when no archive is set; the setter below requires Archive to be set
            ' and otherwise throws NullReferenceException.
            If (m_Archive Is Nothing) Then
               Return Nothing
            End If
            Return m_Archive.Path
         End Get
         Set(ByVal value As String)
            ' Opens the archive file at value; a file that is no archive throws.
            Dim arch As New Jalnoto.Rennovex.Framework.Common.Archive
            Try
               arch.ResetFromFile(value)
            Catch
               arch.Dispose()
               Throw
            End Try
            Me.LastFile = value
            Me.Archive = arch
         End Set
      End Property

      Public Overridable ReadOnly Property TempPath() As String
         Get
            Return m_TempPath
         End Get
      End Property

      Public Overridable Property LastFile() As String
         Get
            ' Only the file name is returned. Example: "C:\data\a.xml" yields "a.xml". When
            ' GetFileName yields nothing, the full stored value is returned instead.
            Dim fileName As String = Path.GetFileName(m_LastFile)
            If (String.IsNullOrEmpty(fileName)) Then
               Return m_LastFile
            Else
               Return fileName
            End If
         End Get
         Set(ByVal value As String)
            ' Check if the original path had to be mentainin
            If (String.IsNullOrEmpty(Path.GetDirectoryName(value))) Then
               ' A bare file name keeps the previous directory. Example: stored "C:\data\a.xml"
               ' and new value "b.xml" give "C:\data\b.xml".
               ' Without a stored directory the bare name stays relative.
               m_LastFile = Path.Combine(CStr(CommonUIOperation.IsNull(Path.GetDirectoryName(m_LastFile), "")), value)
            Else
               ' A value with its own directory replaces the stored path completely.
               m_LastFile = value
            End If
            OnPropertyChanged("LastFile")
         End Set
      End Property

      Private m_Name As String
      Private m_Options As New Options
      Private m_Entry As ArchiveEntry
      Private m_ChoosingNewArchive As Boolean

      ''' <summary>
      ''' Full path of the preview (HTML) file of the selected entry.
      ''' </summary>
      Public Shadows Property Name() As String
         Get
            Return m_Name
         End Get
         Set(ByVal value As String)
            ' A bare name is placed in the viewer's temporary folder, as an HTML file.
            If Not String.IsNullOrEmpty(value) AndAlso Not Path.IsPathRooted(value) AndAlso Not String.IsNullOrEmpty(m_TempPath) Then
               value = Path.Combine(m_TempPath, Path.GetFileNameWithoutExtension(value) & ".html")
            End If
            m_Name = value
         End Set
      End Property

      Public ReadOnly Property Options() As Options
         Get
            Return m_Options
         End Get
      End Property

      ''' <summary>
      ''' The entry whose data the grid and the preview show.
      ''' </summary>
      Public Property Entry() As ArchiveEntry
         Get
            Return m_Entry
         End Get
         Set(ByVal value As ArchiveEntry)
            m_Entry = value
            m_Options.Data = If(value Is Nothing, Nothing, value.DataSet)
            OnPropertyChanged("Entry")
         End Set
      End Property

      ''' <summary>
      ''' True while the user picks a file with the chooser; a missing file is then offered for
      ''' creation instead of being reported.
      ''' </summary>
      Public Property ChoosingNewArchive() As Boolean
         Get
            Return m_ChoosingNewArchive
         End Get
         Set(ByVal value As Boolean)
            m_ChoosingNewArchive = value
         End Set
      End Property

      ''' <summary>
      ''' The framework that hosts the plug-ins, handed to archive creation.
      ''' </summary>
      Public ReadOnly Property PluginHost() As RennovexFramework
         Get
            Return Me.Framework
         End Get
      End Property

      ''' <summary>
      ''' Makes the entry of the reference table that holds the given reference the current entry.
      ''' </summary>
      Public Sub LoadEntry(ByVal reference As Integer)
         If m_Archive Is Nothing Then Return
         For Each t As Global.Jalnoto.Rennovex.Tables.RennovexTable In [Enum].GetValues(GetType(Global.Jalnoto.Rennovex.Tables.RennovexTable))
            Dim entry As ArchiveEntry = m_Archive.GetArchiveEntry(t)
            If entry Is Nothing OrElse entry.DataSet Is Nothing OrElse entry.DataSet.Tables.Count = 0 Then Continue For
            Dim dt As DataTable = entry.DataSet.Tables(0)
            If Not dt.Columns.Contains(Global.Jalnoto.Rennovex.Tables.RennovexSchema.REFERENCE_ID) Then Continue For
            For Each row As DataRow In dt.Rows
               If Not row.IsNull(Global.Jalnoto.Rennovex.Tables.RennovexSchema.REFERENCE_ID) AndAlso CInt(row(Global.Jalnoto.Rennovex.Tables.RennovexSchema.REFERENCE_ID)) = reference Then
                  m_Archive.SetSelectedReference(reference, t)
                  Me.Entry = entry
                  Return
               End If
            Next
         Next
      End Sub
#End Region

#Region "Public Methods"

      ''' <summary>Transform the data into a rennovex form</summary>
      ''' <param name="name">True to include the name</param>
      ''' <param name="friendlyName">True to include the friendlyname</param>
      ''' <param name="rennovexId">True to include the Rennovex ID</param>
      ''' <param name="dataType">True to include the DataType</param>
      ''' <param name="flags">True to include the flags</param>
      ''' <returns>String</returns>
      ''' <remarks></remarks>
      Public Function TransformData(ByVal dataFile As String, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean, ByVal dataType As Boolean, ByVal pattern As Boolean, ByVal flags As Boolean) As String
         ' Both methods delegate to m_DataTransformer and require it to be set.
         Return m_DataTransformer.TransformData(dataFile, name, friendlyName, rennovexId, dataType, pattern, flags)
      End Function

      Public Function CheckBrowserFormat(ByVal file As String) As String
         Return m_DataTransformer.CheckBrowserFormat(file)
      End Function

#End Region

#Region "Nested Classes"
      ''' <summary>
      ''' Base for transformers. Subclasses supply TransformData and Dispose(Boolean); the Get*
      ''' methods are defaults meant to be overridden.
      ''' </summary>
      Private MustInherit Class DataTransformer : Implements IDisposable

         Public MustOverride Function TransformData(ByVal dataFile As String, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean, ByVal dataType As Boolean, ByVal pattern As Boolean, ByVal flags As Boolean) As String
         Protected MustOverride Sub Dispose(ByVal disposing As Boolean)

         Sub New(ByVal arch As Archive)
            Archive = arch
         End Sub

         Private _Aborted As Boolean
         Protected Property Aborted() As Boolean
            Get
               Return _Aborted
            End Get
            Set(ByVal value As Boolean)
               _Aborted = value
            End Set
         End Property

         Private _Archive As Archive
         Protected Property Archive() As Archive
            Get
               Return _Archive
            End Get
            Set(ByVal value As Archive)
               _Archive = value
            End Set
         End Property

         ''' <summary>
         ''' Only sets the flag; a transformer stops only where it checks Aborted.
         ''' </summary>
         Public Sub Abort()
            Aborted = True
         End Sub

         Public Overridable Function CheckBrowserFormat(ByVal file As String) As String
            ' Return the file as it is
            Return file
         End Function

         Protected Overridable Function GetRennovexId(ByVal id As String) As String
            ' Return nothing to not break on the current system
            Return ""
         End Function

         Protected Overridable Function GetDataType(ByVal col As Column) As String
            ' Relies on the column's database type name.
            Return col.GetDbDataType.ToString()
         End Function

         Protected Overridable Function GetFlags(ByVal col As Column) As String
            Return ""
         End Function

         Protected Overridable Function GetPattern(ByVal col As Column) As String
            ' The structure holds no pattern; a subclass may supply one
            Return ""
         End Function

#Region "IDisposable Support"
         ' IDisposable
         Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
         End Sub
#End Region
      End Class

      Private Class SaxTransformer : Inherits DataTransformer

         Private disposedValue As Boolean

         Public Sub New(ByVal arch As Archive)
            MyBase.New(arch)
         End Sub

         Public Overrides Function TransformData(ByVal dataFile As String, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean, ByVal dataType As Boolean, ByVal pattern As Boolean, ByVal flags As Boolean) As String

            ' Perform the transformation. The source file exists, checked on start
            ProcessData(Archive.ConfigurationFile.FullName, dataFile, name, friendlyName, rennovexId, dataType, pattern, flags)

            ' Return the path of the created file
            Return dataFile
         End Function

         Private Sub ProcessData(ByVal sourceFile As String, ByVal destFile As String, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean, ByVal dataType As Boolean, ByVal pattern As Boolean, ByVal flags As Boolean)
            Dim sr As StreamReader = Nothing
            Dim sw As StreamWriter = Nothing
            Dim line As String = Nothing

            ' Create the file and the stream
            Try

               ' Open and create the required stream
               sr = New StreamReader(sourceFile)
               ' StreamWriter creates the destination or overwrites an existing one, writing
               ' UTF-8.
               sw = New StreamWriter(destFile)

               ' Start the reading process
               line = sr.ReadLine
               While (line Is Nothing = False)

                  ' Check if the line is the header
                  If (line.StartsWith("<header>")) Then

                     ' Write the data
                     sw.WriteLine(BuildTableData(Archive.Tables.Find(line), name, friendlyName, rennovexId))
                  ElseIf (line.StartsWith("    <column")) Then
                     ' Column data, build the library 
                     Dim parts() As String = line.Split(New String() {"""><desc>", "</desc><col><name>", "</name><type>"}, StringSplitOptions.RemoveEmptyEntries)
                     sw.WriteLine(BuildColumnData(Archive.Tables.Find(parts(2)), Archive.Tables.Find(parts(2)).Columns.Find(parts(1)), name, friendlyName, rennovexId, dataType, pattern, flags))
                     parts = Nothing
                  Else
                     ' copy the data
                     sw.WriteLine(line)
                  End If

                  ' Go to the next element
                  line = sr.ReadLine
               End While

            Finally
               ' Both streams are closed even on error, so a partly written destination can
               ' remain.
               If (Not sr Is Nothing) Then
                  sr.Close()
                  sr = Nothing
               End If
               If (Not sw Is Nothing) Then
                  sw.Close()
                  sw = Nothing
               End If
            End Try

         End Sub

         Private Function BuildTableData(ByVal tbl As Table, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean) As String
            Dim sb As New Text.StringBuilder

            ' Build the table header
            sb.Append("<header>")

            ' Write the name if requested
            If (name) Then
               ' Header members are always written in the order name, desc, rennovexId, each only
               ' when its flag is set.
               sb.Append(BuildTableMember("<name>", tbl.Name, "</name>"))
            End If

            ' Write the friendly name
            If (friendlyName) Then
               sb.Append(BuildTableMember("<desc>", tbl.Comment, "</desc>"))
            End If

            ' Write the table id
            If (rennovexId) Then
               sb.Append(BuildTableMember("<rennovexId>", GetRennovexId(tbl.Id), "</rennovexId>"))
            End If

            sb.Append("</header>")
            Return sb.ToString()
         End Function

         Private Function BuildColumnData(ByVal tbl As Table, ByVal col As Column, ByVal name As Boolean, ByVal friendlyName As Boolean, ByVal rennovexId As Boolean, ByVal dataType As Boolean, ByVal pattern As Boolean, ByVal flags As Boolean) As String
            Dim sb As New Text.StringBuilder

            ' Build the table header
            sb.Append("    <column>")

            ' Write the description (the column's comment) if requested
            If (friendlyName) Then
               sb.Append(BuildTableMember("<desc>", col.Comment, "</desc>"))
            End If

            If (name) Then
               sb.Append(BuildTableMember("<name>", col.Name, "</name>"))
            End If

            ' Write the table id
            If (rennovexId AndAlso Not tbl Is Nothing) Then
               sb.Append(BuildTableMember("<rennovexId>", GetRennovexId(tbl.Id + col.Id), "</rennovexId>"))
            End If

            If (dataType) Then
               sb.Append(BuildTableMember("<type>", GetDataType(col), "</type>"))
            End If

            If (pattern) Then
               sb.Append(BuildTableMember("<pattern>", GetPattern(col), "</pattern>"))
            End If

            If (flags) Then
               sb.Append(BuildTableMember("<flags>", GetFlags(col), "</flags>"))
            End If

            ' The members are child elements between the open and the close tag.
            sb.Append("</column>")
            Return sb.ToString()
         End Function

         Private Shared Function BuildTableMember(ByVal open As String, ByVal value As String, ByVal close As String) As String
            Return open & value & close
         End Function

         Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' No resources are held here; ProcessData closes its own streams.
            Me.disposedValue = True
         End Sub
      End Class
#End Region

      Protected Overridable Sub Dispose(ByVal disposing As Boolean)
         If Not Me.disposedValue Then
            If disposing Then
               ' The transformer is disposed once and released; later calls skip it because
               ' disposedValue is set.
               If Not m_DataTransformer Is Nothing Then
                  m_DataTransformer.Dispose()
                  m_DataTransformer = Nothing
               End If
            End If
         End If
         Me.disposedValue = True
      End Sub

#Region " IDisposable Support "
      Private disposedValue As Boolean

      Public Sub Dispose() Implements IDisposable.Dispose
         ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
         Dispose(True)
         GC.SuppressFinalize(Me)
      End Sub
#End Region

   End Class
End Namespace
