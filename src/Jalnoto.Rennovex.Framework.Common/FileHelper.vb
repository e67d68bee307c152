#Region "Imports Statements"


#End Region

'''<summary>
'''File helpers: MIME types and temporary files that belong to an archive.
'''</summary>
Public NotInheritable Class FileHelper

    Private Shared ReadOnly m_MimeTypes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {".bmp", "image/bmp"}, {".gif", "image/gif"}, {".jpg", "image/jpeg"}, {".jpeg", "image/jpeg"},
        {".png", "image/png"}, {".tif", "image/tiff"}, {".tiff", "image/tiff"}, {".ico", "image/x-icon"},
        {".svg", "image/svg+xml"}, {".txt", "text/plain"}, {".csv", "text/csv"}, {".htm", "text/html"},
        {".html", "text/html"}, {".xml", "text/xml"}, {".xsd", "text/xml"}, {".xsl", "text/xml"},
        {".xslt", "text/xml"}, {".rtf", "application/rtf"}, {".pdf", "application/pdf"},
        {".doc", "application/msword"}, {".xls", "application/vnd.ms-excel"},
        {".ppt", "application/vnd.ms-powerpoint"},
        {".docx", "application/vnd.openxmlformats-officedocument.wordprocessingml.document"},
        {".xlsx", "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"},
        {".zip", "application/zip"}, {".smx", "application/zip"}, {".json", "application/json"},
        {".mp3", "audio/mpeg"}, {".wav", "audio/wav"}, {".mp4", "video/mp4"}, {".avi", "video/x-msvideo"}}

    Private Sub New()
    End Sub

    '''<summary>MIME type of a file extension (with or without the dot); application/octet-stream when unknown.</summary>
    Public Shared Function GetMimeType(ByVal extension As String) As String
        If String.IsNullOrEmpty(extension) Then Return "application/octet-stream"
        If Not extension.StartsWith(".", StringComparison.Ordinal) Then extension = "." & extension
        Dim mime As String = Nothing
        If m_MimeTypes.TryGetValue(extension, mime) Then Return mime
        Return "application/octet-stream"
    End Function

    '''<summary>Registers a file (or folder) the archive deletes when it is disposed.</summary>
    Public Shared Sub RegisterTempPath(ByVal arch As Archive, ByVal path As String)
        If arch Is Nothing OrElse String.IsNullOrEmpty(path) Then Return
        arch.RegisterTempPath(path)
    End Sub

End Class
