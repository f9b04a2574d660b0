' Stand-in for BorlasRetail.Common.IO.FilesAndDir, part of another maker's library that can't be
' had: only the members that src/ calls.
Namespace IO
    Public NotInheritable Class FilesAndDir

        Public Enum IsRecursion
            No
            Yes
        End Enum

        ''' <summary>
        ''' The value of the environment variable name, or defaultValue when it is not set.
        ''' </summary>
        Public Shared Function GetEnvironmentInfo(ByVal name As String, ByVal defaultValue As String) As String
            Dim value As String = Environment.GetEnvironmentVariable(name)
            Return If(String.IsNullOrEmpty(value), defaultValue, value)
        End Function

        ''' <summary>
        ''' Adds to list the files of folder (and of its subfolders with IsRecursion.Yes) whose names
        ''' hold filter, do not hold exclude and end with extension, where these are not empty: full
        ''' paths when fullPath, else names. A folder that does not exist adds none.
        ''' </summary>
        Public Shared Sub GetFilesListByFilter(ByVal folder As String, ByVal list As ArrayList, ByVal recursion As IsRecursion, ByVal filter As String, ByVal exclude As String, ByVal extension As String, ByVal fullPath As Boolean)
            If Not Directory.Exists(folder) Then Return
            For Each file As String In Directory.GetFiles(folder, "*", If(recursion = IsRecursion.Yes, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
                Dim name As String = Path.GetFileName(file)
                If name.Contains(filter) AndAlso (exclude = "" OrElse Not name.Contains(exclude)) AndAlso name.EndsWith(extension) Then
                    list.Add(If(fullPath, file, name))
                End If
            Next
        End Sub

        ''' <summary>
        ''' The text of the file, read with the named encoding (UTF-8 when encodingName is empty), or
        ''' Nothing when the file cannot be read. This stand-in needs no password, so password is
        ''' not used.
        ''' </summary>
        Public Shared Function FileToString(ByVal path As String, ByVal encodingName As String, ByVal password As String) As String
            Try
                Return File.ReadAllText(path, If(encodingName = "", Text.Encoding.UTF8, Text.Encoding.GetEncoding(encodingName)))
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
End Namespace
