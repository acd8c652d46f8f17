Imports System.IO

''' <summary>
''' Runs the program as a user does, under Mono, and reads what it prints and its exit code.
''' </summary>
Public Class MainModuleTests

    ''' <summary>
    ''' Starts the program under mono with every argument wrapped in double quotes, so a path with
    ''' spaces stays one argument. For Run("/?") the command line is the quoted program path
    ''' followed by "/?". Returns the exit code with everything written to standard output.
    ''' </summary>
    Private Shared Function Run(ByVal ParamArray args As String()) As (Code As Integer, Output As String)
        Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZalnolorVSdocmanCmdLine.exe")
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {program}.Concat(args).Select(Function(a) """" & a & """")))
        ' Shell execution has to be off for output redirection and for the environment variable
        ' below to take effect.
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        ' Makes Mono resolve file paths regardless of letter case and path separator direction, so
        ' Windows-style paths resolve.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using process As Process = Process.Start(info)
            ' Output is read to the end before waiting, because waiting first could stall if the
            ' child fills the pipe buffer.
            Dim output As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return (process.ExitCode, output)
        End Using
    End Function

    ''' <summary>
    ''' Help exits with 0, and each argument error exits with 2 after printing its message.
    ''' </summary>
    <Fact>
    Public Sub HelpAndArgumentErrorsGiveTheirTextsAndExitCodes()
        Dim help = Run("/?")
        Assert.Equal(0, help.Code)
        Assert.StartsWith("VSdocman command line compiler", help.Output)

        Dim none = Run()
        Assert.Equal(2, none.Code)
        Assert.StartsWith("ERROR: No parameters specified", none.Output)

        Dim noOperation = Run("/operation", "compileAll", "X.sln")
        Assert.Equal(2, noOperation.Code)
        Assert.StartsWith("ERROR: Incorrect or no /operation specified", noOperation.Output)

        ' The last argument is an option's value, so no path is left.
        Dim noProject = Run("/operation", "compileProject", "/profile", "default")
        Assert.Equal(2, noProject.Code)
        Assert.StartsWith("ERROR: No project path specified", noProject.Output)

        Dim noSolution = Run("/operation", "compileSolution")
        Assert.Equal(2, noSolution.Code)
        Assert.StartsWith("ERROR: No solution path specified", noSolution.Output)

        ' The deprecated option is rejected with exit code 2 even though both an operation and a
        ' path are given.
        Dim baseProject = Run("/operation", "compileSolutionToSingle", "/baseProject", "VbLib", "X.sln")
        Assert.Equal(2, baseProject.Code)
        Assert.StartsWith("ERROR: The deprecated /baseProject parameter was specified", baseProject.Output)
    End Sub

    ''' <summary>
    ''' The whole run: the stand-in is created through its ProgID, the add-in it loads hands over
    ''' its connector, and the connector compiles the solution's projects into HTML pages.
    ''' </summary>
    <Fact>
    Public Sub CompileSolutionWritesAPageForEachDocumentedTypeAndMember()
        ' The samples directory sits four levels above the test output directory.
        Dim samples As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "Samples"))
        Dim work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For Each file As String In Directory.GetFiles(samples, "*", SearchOption.AllDirectories)
            ' Removing the samples prefix and its separator keeps the relative path, so with
            ' samples "/s", "/s/VbLib/A.vb" becomes "VbLib/A.vb" under the throwaway work
            ' directory.
            Dim target As String = Path.Combine(work, file.Substring(samples.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target)
        Next

        Dim result = Run("/operation", "compileSolution", "/profile", "default", Path.Combine(work, "Sample.sln"))

        Assert.Equal(0, result.Code)
        ' All pages are joined into one string so each heading can be searched across every
        ' generated file.
        Dim vbPages As String = String.Join(vbLf, Directory.GetFiles(Path.Combine(work, "VbLib", "VSdoc"), "*.htm").Select(Function(f) IO.File.ReadAllText(f)))
        Assert.Contains("<h1>Circle Class</h1>" & vbCrLf & "<p>A circle of a given radius.</p>", vbPages)
        Assert.Contains("<h1>Circle.Area Method</h1>", vbPages)
        Dim csPages As String = String.Join(vbLf, Directory.GetFiles(Path.Combine(work, "CsLib", "VSdoc"), "*.htm").Select(Function(f) IO.File.ReadAllText(f)))
        Assert.Contains("<h1>Counter Class</h1>", csPages)
        Assert.Contains("Documentation written to", result.Output)
        Directory.Delete(work, True)
    End Sub

End Class
