Imports System.Xml
Imports Jalnoto.Rennovex.Framework.Common

Namespace Model

    ''' <summary>
    ''' Fields the archive viewer's preview shows in the header of each table. The names equal the
    ''' Tag texts of the viewer's check boxes.
    ''' </summary>
    Public Enum Options_Fields
        Name
        FriendlyName
        RennovexId
        Pattern
        DataType
        Flags
    End Enum

    ''' <summary>
    ''' Preview options of the archive viewer: the header fields, original or XSLT view, and the
    ''' style sheet made from them for the data shown.
    ''' </summary>
    Public Class Options

        ''' <summary>
        ''' Fields that were never set are not in the dictionary and count as shown, so a new
        ''' Options turns on every header row.
        ''' </summary>
        Private m_Fields As New Dictionary(Of Options_Fields, Boolean)
        ''' <summary>
        ''' Starts True, so the styled view is the default.
        ''' </summary>
        Private m_ViewXslt As Boolean = True
        Private m_Data As DataSet
        Private m_Archive As Archive

        Default Public Property Item(ByVal field As Options_Fields) As Boolean
            Get
                Dim value As Boolean
                ' A missing key returns True rather than False, which is why a field is hidden
                ' only after it has been explicitly set to False.
                If m_Fields.TryGetValue(field, value) Then Return value
                Return True
            End Get
            Set(ByVal value As Boolean)
                ' Assigning through the indexer adds or overwrites the entry, so each field has at
                ' most one stored value.
                m_Fields(field) = value
            End Set
        End Property

        ''' <summary>
        ''' True shows the data through the style sheet, False shows the original XML.
        ''' </summary>
        Public Property ViewXslt() As Boolean
            Get
                Return m_ViewXslt
            End Get
            Set(ByVal value As Boolean)
                m_ViewXslt = value
            End Set
        End Property

        Public Property ShowName() As Boolean
            Get
                Return Me(Options_Fields.Name)
            End Get
            Set(ByVal value As Boolean)
                Me(Options_Fields.Name) = value
            End Set
        End Property

        Public Property ShowFriendlyName() As Boolean
            Get
                Return Me(Options_Fields.FriendlyName)
            End Get
            Set(ByVal value As Boolean)
                Me(Options_Fields.FriendlyName) = value
            End Set
        End Property

        Public Property ShowRennovexId() As Boolean
            Get
                Return Me(Options_Fields.RennovexId)
            End Get
            Set(ByVal value As Boolean)
                Me(Options_Fields.RennovexId) = value
            End Set
        End Property

        Public Property ShowDataType() As Boolean
            Get
                Return Me(Options_Fields.DataType)
            End Get
            Set(ByVal value As Boolean)
                Me(Options_Fields.DataType) = value
            End Set
        End Property

        Public Property ShowFlags() As Boolean
            Get
                Return Me(Options_Fields.Flags)
            End Get
            Set(ByVal value As Boolean)
                Me(Options_Fields.Flags) = value
            End Set
        End Property

        ''' <summary>
        ''' The data the style sheet is made for.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property Data() As DataSet
            Get
                Return m_Data
            End Get
            Set(ByVal value As DataSet)
                m_Data = value
            End Set
        End Property

        ''' <summary>
        ''' Archive whose structure gives friendly names, ids and types of the columns.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public Property Archive() As Archive
            Get
                Return m_Archive
            End Get
            Set(ByVal value As Archive)
                m_Archive = value
            End Set
        End Property

        ''' <summary>
        ''' A style sheet that shows each table of Data as an HTML table: the chosen header rows,
        ''' then one row per data row.
        ''' </summary>
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ViewModelXslt() As XmlDocument
            Get
                ' Every read builds a new document from the current Data and Archive, so changes
                ' to either show on the next read. All names are escaped because they go into XML
                ' text, and LoadXml would throw on markup that is not well-formed.
                Dim sb As New Text.StringBuilder
                sb.Append("<xsl:stylesheet version=""1.0"" xmlns:xsl=""http://www.w3.org/1999/XSL/Transform"">")
                sb.Append("<xsl:output method=""html"" encoding=""utf-8""/>")
                sb.Append("<xsl:template match=""/""><html><head><meta charset=""utf-8""/><title>")
                ' Without Data, the title is empty and the body holds no tables, but the style
                ' sheet is still valid.
                sb.Append(Esc(If(m_Data Is Nothing, "", m_Data.DataSetName)))
                sb.Append("</title></head><body>")
                If m_Data IsNot Nothing Then
                    For Each dt As DataTable In m_Data.Tables
                        AppendTable(sb, dt)
                    Next
                End If
                sb.Append("</body></html></xsl:template></xsl:stylesheet>")
                Dim doc As New XmlDocument
                doc.LoadXml(sb.ToString())
                Return doc
            End Get
        End Property

        Private Sub AppendTable(ByVal sb As Text.StringBuilder, ByVal dt As DataTable)
            Dim tbl As Table = Nothing
            ' The archive table is looked up by the DataTable's name. Without an archive, or
            ' without a match, tbl stays Nothing and the header text comes from the DataColumn
            ' alone.
            If m_Archive IsNot Nothing Then tbl = m_Archive.Tables.Find(dt.TableName)
            Dim cols As New List(Of DataColumn)
            For Each c As DataColumn In dt.Columns
                ' Hidden columns are left out of both the header rows and the data cells, so each
                ' header cell stays over its data cell.
                If c.ColumnMapping <> MappingType.Hidden Then cols.Add(c)
            Next

            sb.Append("<h3>").Append(Esc(dt.TableName)).Append("</h3><table border=""1"" cellspacing=""0"" cellpadding=""2"">")
            ' Header rows follow the declaration order of the enum values. Each enabled field
            ' gives one row with one cell per visible column. For example, with only Name and
            ' DataType on and an Int32 column Id and a String column Title, the rows are "Id |
            ' Title" and "Int32 | String".
            For Each field As Options_Fields In [Enum].GetValues(GetType(Options_Fields))
                ' Pattern never becomes a header row, whatever its value.
                If Not Me(field) OrElse field = Options_Fields.Pattern Then Continue For
                sb.Append("<tr>")
                For Each c As DataColumn In cols
                    sb.Append("<th>").Append(Esc(HeaderText(field, c, If(tbl Is Nothing, Nothing, tbl.Columns.Find(c.ColumnName))))).Append("</th>")
                Next
                sb.Append("</tr>")
            Next
            ' The for-each takes the children of the document element whose local name equals the
            ' table name, so a namespace prefix does not stop the match. EncodeLocalName turns
            ' characters not allowed in XML names into escape sequences, for example a space
            ' becomes _x0020_, matching the element names a DataSet writes.
            sb.Append("<xsl:for-each select=""/*/*[local-name()='").Append(Esc(XmlConvert.EncodeLocalName(dt.TableName))).Append("']""><tr>")
            For Each c As DataColumn In cols
                Dim name As String = Esc(XmlConvert.EncodeLocalName(c.ColumnName))
                ' Columns mapped to attributes are read from the row element's attributes, and all
                ' others from its child elements. A missing value gives an empty cell.
                If c.ColumnMapping = MappingType.Attribute Then
                    sb.Append("<td><xsl:value-of select=""@*[local-name()='").Append(name).Append("']""/></td>")
                Else
                    sb.Append("<td><xsl:value-of select=""*[local-name()='").Append(name).Append("']""/></td>")
                End If
            Next
            sb.Append("</tr></xsl:for-each></table>")
        End Sub

        Private Shared Function HeaderText(ByVal field As Options_Fields, ByVal c As DataColumn, ByVal col As Column) As String
            Select Case field
                Case Options_Fields.Name
                    Return c.ColumnName
                Case Options_Fields.FriendlyName
                    ' Without a friendly name in the archive, the column's Caption is used, which
                    ' equals the column name unless set otherwise.
                    If col IsNot Nothing AndAlso Not String.IsNullOrEmpty(col.FriendlyName) Then Return col.FriendlyName
                    Return c.Caption
                Case Options_Fields.RennovexId
                    If col IsNot Nothing Then Return col.RennovexId
                    Return String.Empty
                Case Options_Fields.DataType
                    Return c.DataType.Name
                Case Options_Fields.Flags
                    ' NOT NULL shows when either the archive column or the DataColumn forbids
                    ' nulls. Otherwise the cell is empty.
                    If col IsNot Nothing AndAlso Not col.AllowNull Then Return "NOT NULL"
                    If Not c.AllowDBNull Then Return "NOT NULL"
                    Return String.Empty
            End Select
            ' Reached for Pattern and for any value not listed above.
            Return String.Empty
        End Function

        Private Shared Function Esc(ByVal s As String) As String
            ' Nothing becomes an empty string, and the XML special characters are replaced by
            ' entities.
            Return Security.SecurityElement.Escape(If(s, String.Empty))
        End Function

    End Class

End Namespace
