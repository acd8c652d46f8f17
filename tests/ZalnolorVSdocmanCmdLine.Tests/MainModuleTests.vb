Imports System.IO

''' <summary>
''' Runs the program as a user does, under Mono, and reads what it prints and its exit code.
''' </summary>
Public Class MainModuleTests

    Private Shared Function Run(ByVal ParamArray args As String()) As (Code As Integer, Output As String)
        Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZalnolorVSdocmanCmdLine.exe")
        Dim info As New ProcessStartInfo("mono", String.Join(" ", {program}.Concat(args).Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using process As Process = Process.Start(info)
            Dim output As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Return (process.ExitCode, output)
        End Using
    End Function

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

        Dim baseProject = Run("/operation", "compileSolutionToSingle", "/baseProject", "VbLib", "X.sln")
        Assert.Equal(2, baseProject.Code)
        Assert.StartsWith("ERROR: The deprecated /baseProject parameter was specified", baseProject.Output)
    End Sub

    ''' <summary>
    ''' The Visual Studio stand-in is created through its ProgID and answers, but without the
    ''' add-in no connector is there.
    ''' </summary>
    <Fact>
    Public Sub CompileSolutionWithoutTheAddinEndsAtTheConnectorLookup()
        Dim solution As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "Samples", "Sample.sln"))

        Dim result = Run("/operation", "compileSolution", "/profile", "default", solution)

        Assert.Equal(3, result.Code)
        Assert.Contains("Using the latest installed version which is Visual Studio 2015 (Microsoft Visual Studio 14.0).", result.Output)
        Assert.Contains("ERROR: System.ApplicationException: VSdocman couldn't be found in Visual Studio process.", result.Output)
    End Sub

End Class
