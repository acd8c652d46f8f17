' Stand-in for ZipStorer, an outside zip class that no package registry serves: only the members
' that 004's Module1 calls, with the zip work handed to System.IO.Compression.
Imports System.IO
Imports System.IO.Compression

Public Class ZipStorer

   Public Enum Compression As UShort
      Store = 0
      Deflate = 8
   End Enum

   Private ReadOnly m_archive As ZipArchive

   Private Sub New(ByVal archive As ZipArchive)
      m_archive = archive
   End Sub

   ''' <summary>Creates a new zip file at the given path; the comment is not stored.</summary>
   Public Shared Function Create(ByVal filename As String, ByVal comment As String) As ZipStorer
      Return New ZipStorer(ZipFile.Open(filename, ZipArchiveMode.Create))
   End Function

   ''' <summary>Adds a file under its name in the zip; backslashes become the zip's slashes.</summary>
   Public Sub AddFile(ByVal method As Compression, ByVal pathname As String, ByVal filenameInZip As String, ByVal comment As String)
      Dim level As CompressionLevel = If(method = Compression.Store, CompressionLevel.NoCompression, CompressionLevel.Optimal)
      m_archive.CreateEntryFromFile(pathname, filenameInZip.Replace("\"c, "/"c).TrimStart("/"c), level)
   End Sub

   Public Sub Close()
      m_archive.Dispose()
   End Sub
End Class
