' Stand-in for Visual Studio: the start program (devenv.exe). It does what a person does in the IDE
' and no more: opens the solution or project named on its command line, opens a file at a line
' when asked, runs one named command, works in the tool windows that the command shows until they
' are closed, saves the file it opened, and quits.

Module Program

    ''' <summary>
    ''' devenv.exe SOLUTION_OR_PROJECT [/edit FILE [/line N]] [/command "NAME [ARGUMENTS]"]
    ''' Returns 0, or 1 when nothing is named or a step fails.
    ''' </summary>
    <STAThread()> _
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.WriteLine("Usage: devenv.exe SOLUTION_OR_PROJECT [/edit FILE [/line N]] [/command ""NAME [ARGUMENTS]""]")
            Return 1
        End If

        ' Started by a person, not by automation.
        Dim dte As New DTELatest(True)
        Try
            If args(0).EndsWith(".sln", StringComparison.OrdinalIgnoreCase) Then
                dte.Solution.Open(args(0))
            Else
                dte.Solution.AddFromFile(args(0))
            End If

            Dim fileName As String = ArgumentValue(args, "/edit")
            Dim document As EnvDTE.Document = Nothing
            If fileName IsNot Nothing Then
                dte.OpenFile(EnvDTE.Constants.vsViewKindTextView, fileName)
                document = dte.ActiveDocument
                CType(document.Selection, EnvDTE.TextSelection).GotoLine(CInt(If(ArgumentValue(args, "/line"), "1")))
            End If

            ' The command's name ends at the first space; the rest are its arguments.
            Dim command As String = ArgumentValue(args, "/command")
            If command IsNot Nothing Then
                Dim space As Integer = command.IndexOf(" "c)
                If space < 0 Then
                    dte.ExecuteCommand(command)
                Else
                    dte.ExecuteCommand(command.Substring(0, space), command.Substring(space + 1))
                End If
            End If

            dte.ShowToolWindows()
            If document IsNot Nothing AndAlso Not document.Saved Then
                document.Save()
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("ERROR: " & ex.Message)
            Return 1
        Finally
            dte.Quit()
        End Try
    End Function

    ''' <summary>
    ''' The argument after the option name (any case), or Nothing when the option isn't given.
    ''' </summary>
    Private Function ArgumentValue(ByVal args() As String, ByVal name As String) As String
        For i As Integer = 1 To args.Length - 2
            If String.Equals(args(i), name, StringComparison.OrdinalIgnoreCase) Then
                Return args(i + 1)
            End If
        Next
        Return Nothing
    End Function

End Module
