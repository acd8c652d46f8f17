''' <summary>
''' Pairs a page's path on disk with the entry name it gets inside the package.
''' </summary>
Friend Class FileInfo

   'Complete (absolute) path to file.
   Private m_FileSystemFullPath As String
   Friend ReadOnly Property FileSystemFullPath() As String
      Get
         Return m_FileSystemFullPath
      End Get
   End Property

   'Relative path inside ZIP file.
   Private m_PathInZip As String
   Friend ReadOnly Property PathInZip() As String
      Get
         Return m_PathInZip
      End Get
   End Property

   '/// <remarks>Params: 
   '/// - fileSystemPath: Absolute or relative path to file, containing wildcards.
   '/// - Base directory.</remarks>
   Public Sub New(ByVal fileSystemPath As String, ByVal baseDirectory As String)
      m_FileSystemFullPath = fileSystemPath

      'Compute absolute path for given basedir (if given) and filesystem path.
      If baseDirectory.Length > 0 Then
         ' Path.Combine returns the second path unchanged when it is absolute, so absolute list
         ' entries are not moved under the base directory.
         m_FileSystemFullPath = System.IO.Path.Combine(baseDirectory, _
                                               m_FileSystemFullPath)
      End If

      'Get relative path for this file (subtract basedir from file path).
      m_PathInZip = GetRelativePath(FileSystemFullPath, baseDirectory)
   End Sub

   ''' <summary>
   ''' Creates a relative path from one file or folder to another.
   ''' </summary>
   ''' <param name="absoluteFilePath">Contains the full path of the file or folder which 
   ''' should be converted to relative path (may contain wildcards)</param>
   ''' <param name="basePath">The source path the output should be 
   ''' relative to. This path is always considered to be a directory.</param>
   ''' <returns>The relative path, or the full path if it is not possible to 
   ''' compute relative path.</returns>
   ''' <remarks>If absolute path and base path are on the different drives or 
   ''' shares, return absolute path.</remarks>
   Private Function GetRelativePath(ByVal absoluteFilePath As String, _
                                    ByVal basePath As String) As String
      Dim result As String = absoluteFilePath

      ' On any exception the result stays the unchanged full path.
      Try
         Dim absolutePathInUri, baseUri As System.Uri
         absolutePathInUri = New System.Uri(absoluteFilePath)
         ' The trailing backslash makes the Uri a directory; without it "C:\doc" would be
         ' resolved from C:\ and the result would start with "doc/".
         If Not basePath.EndsWith("\") Then basePath += "\"
         baseUri = New System.Uri(basePath)
         result = baseUri.MakeRelativeUri(absolutePathInUri).ToString()

         ' MakeRelativeUri uses forward slashes, so they are turned back into backslashes.
         If basePath.Contains("\") Then result = result.Replace("/", "\")
         ' Undoes Uri escaping, e.g. "my%20page.htm" becomes "my page.htm".
         result = System.Uri.UnescapeDataString(result)
      Catch ex As System.Exception
      End Try

      Return result
   End Function
End Class

''' <summary>
''' Keyed by full path, so a file matched by several list lines is stored once and the last match
''' wins.
''' </summary>
Friend Class FileInfoList
   Inherits System.Collections.Generic.Dictionary(Of String, FileInfo)

   '/// <summary>Read the file list and add files to this collection.</summary>
   '/// <param name="filename">File with list of files.</param>
   '/// <param name="baseDirectory">Base directory.</param>
   Friend Sub ReadFromFile(ByVal filename As String, ByVal baseDirectory As String)
      Clear()
      Using sr As IO.StreamReader = IO.File.OpenText(filename)
      Dim nextLine As String
      Do While sr.EndOfStream = False
         nextLine = sr.ReadLine()
         nextLine = nextLine.Trim
         ' Quotes are stripped after whitespace, so the line  "a b.htm"  yields a b.htm.
         nextLine = nextLine.Trim(CType("""", Char))
         If nextLine.Length > 0 Then
            addFile(nextLine, baseDirectory)
         End If
      Loop
      End Using
   End Sub

   Private Sub addFile(ByVal fileSystemPath As String, _
                       ByVal baseDirectory As String)
      Dim fi As New FileInfo(fileSystemPath, baseDirectory)
      ' The file-name part may contain wildcards; "html\*.htm" expands to every matching file
      ' in that folder only, not in its subfolders.
      Dim dirPart As String = IO.Path.GetDirectoryName(fi.FileSystemFullPath)
      Dim files As String() = _
         IO.Directory.GetFiles(If(dirPart.Length = 0, ".", dirPart), _
                               IO.Path.GetFileName(fi.FileSystemFullPath))
      For Each onePath As String In files
         Dim entryPath As String = If(dirPart.Length = 0, IO.Path.GetFileName(onePath), onePath)
         ' Each match gets its own FileInfo so that its own PathInZip is computed.
         Me.Item(entryPath) = New FileInfo(entryPath, baseDirectory)
      Next
   End Sub

End Class
