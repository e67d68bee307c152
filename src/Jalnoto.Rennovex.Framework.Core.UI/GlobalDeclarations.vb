''' <summary>
''' Global declarations
''' </summary>
''' <remarks></remarks>
Friend Module GlobalDeclarations

    ''' <summary>
    ''' Width in pixels that text takes when drawn with font on g.
    ''' </summary>
    Friend Function MeasureDisplayStringWidth(ByVal g As Graphics, ByVal text As String, ByVal font As Font) As Integer
        If String.IsNullOrEmpty(text) Then Return 0
        Return TextRenderer.MeasureText(g, text, font).Width
    End Function

    ''' <summary>
    ''' Adds icon to imageList under the key prefix (or prefix.key) unless that key was added before.
    ''' </summary>
    ''' <returns>1 when the image was added, 0 when the key was already there</returns>
    Friend Function AddUniqueEntry(ByVal imageList As ImageList, ByVal loaded As Dictionary(Of String, String), ByVal prefix As String, ByVal icon As Icon) As Integer
        Return AddUniqueEntry(imageList, loaded, prefix, icon, Nothing)
    End Function

    Friend Function AddUniqueEntry(ByVal imageList As ImageList, ByVal loaded As Dictionary(Of String, String), ByVal prefix As String, ByVal icon As Icon, ByVal key As String) As Integer
        Dim fullKey As String = If(String.IsNullOrEmpty(key), prefix, prefix & "." & key)
        SyncLock loaded
            If loaded.ContainsKey(fullKey) OrElse icon Is Nothing Then Return 0
            loaded.Add(fullKey, fullKey)
            imageList.Images.Add(fullKey, icon)
        End SyncLock
        Return 1
    End Function

End Module
