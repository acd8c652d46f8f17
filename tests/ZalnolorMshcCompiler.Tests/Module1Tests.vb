Imports System.IO
Imports System.IO.Compression

Public Class Module1Tests

   ''' <summary>
   ''' Sends Console.Out to a StringWriter while Main runs and returns the exit code together with
   ''' everything printed; Finally puts the console back even when Main throws.
   ''' </summary>
   Private Shared Function Run(ParamArray args As String()) As (Code As Integer, Output As String)
      Dim saved = Console.Out
      Dim writer As New StringWriter()
      Console.SetOut(writer)
      Try
         Return (Module1.Main(args), writer.ToString())
      Finally
         Console.SetOut(saved)
      End Try
   End Function

   <Fact>
   Public Sub PacksListedAndWildcardFilesUnderTheirRelativePaths()
      Dim root = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
      Dim baseDir = Path.Combine(root, "doc")
      Directory.CreateDirectory(Path.Combine(baseDir, "html"))
      Directory.CreateDirectory(Path.Combine(baseDir, "img"))
      File.WriteAllText(Path.Combine(baseDir, "html", "a.htm"), "page a")
      File.WriteAllText(Path.Combine(baseDir, "html", "b.htm"), "page b")
      File.WriteAllText(Path.Combine(baseDir, "html", "skip.txt"), "not listed")
      File.WriteAllText(Path.Combine(baseDir, "img", "pic.png"), "picture")
      Dim list = Path.Combine(root, "list.txt")
      ' One wildcard line and one quoted path; skip.txt does not match *.htm, so only three files
      ' are expected in the archive.
      File.WriteAllLines(list, {"html/*.htm", """img/pic.png"""})
      Dim mshc = Path.Combine(root, "out.mshc")

      ' The switches come in name-value pairs, and the output file is the last argument.
      Assert.Equal(0, Run("/baseDirectory", baseDir, "/fileList", list, mshc).Code)

      Using archive = ZipFile.OpenRead(mshc)
         ' Entry names use forward slashes, since ZipStorer.AddFile turns backslashes into slashes
         ' and trims leading ones.
         Dim entries = archive.Entries.ToDictionary(Function(e) e.FullName, Function(e) New StreamReader(e.Open()).ReadToEnd())
         Assert.Equal({"html/a.htm", "html/b.htm", "img/pic.png"}, entries.Keys.OrderBy(Function(k) k))
         Assert.Equal("page a", entries("html/a.htm"))
         Assert.Equal("picture", entries("img/pic.png"))
      End Using

      ' Without a base directory a bare file name is taken from the current folder.
      Dim bareList = Path.Combine(root, "bare.txt")
      Dim bareMshc = Path.Combine(root, "bare.mshc")
      File.WriteAllLines(bareList, {"a.htm"})
      Dim saved = Environment.CurrentDirectory
      ' The current directory belongs to the whole process, so it is put back in Finally even when
      ' the run fails.
      Environment.CurrentDirectory = Path.Combine(baseDir, "html")
      Try
         Assert.Equal(0, Run("/fileList", bareList, bareMshc).Code)
      Finally
         Environment.CurrentDirectory = saved
      End Try
      Using archive = ZipFile.OpenRead(bareMshc)
         ' A bare name with no base directory is stored as the name alone, with no folder part.
         Assert.Equal({"a.htm"}, archive.Entries.Select(Function(e) e.FullName))
      End Using
      Directory.Delete(root, True)
   End Sub

   <Fact>
   Public Sub HelpAndMissingParametersGiveTheirTextsAndExitCodes()
      ' "/?" gives the help text and exit code 0, even when another switch follows.
      Dim help = Run("/?", "/fileList")
      Assert.Equal(0, help.Code)
      Assert.StartsWith("Mshc file command line compiler", help.Output)

      ' Exit code 1 is expected for each missing parameter and 2 for a list file that does not
      ' exist, whose exception name is printed.
      Dim none = Run()
      Assert.Equal(1, none.Code)
      Assert.Contains("ERROR: No parameters specified", none.Output)

      Dim noMshc = Run("/fileList", "list.txt")
      Assert.Equal(1, noMshc.Code)
      Assert.Contains("ERROR: No MSHC filename specified", noMshc.Output)

      Dim noList = Run("/baseDirectory", "doc", "out.mshc")
      Assert.Equal(1, noList.Code)
      Assert.Contains("ERROR: No fileList file specified", noList.Output)

      Dim missingList = Run("/fileList", Path.Combine(Path.GetTempPath(), "no-such-list.txt"), "out.mshc")
      Assert.Equal(2, missingList.Code)
      Assert.Contains("FileNotFoundException", missingList.Output)
   End Sub
End Class
