' Turns a command-line array into read-only settings: Visual Studio version, operation, profile,
' base project, help flag, and a solution or project path. The array constructor parses a clone,
' and getArgValue marks each switch and value it uses with a " * " prefix. The path can therefore
' be found as the last unmarked element. A second constructor sets the values directly, and
' argumentExists checks for any switch against a fresh copy of the untouched array.
Option Strict On
Option Explicit On

Imports System

Class CommandLineArguments

    ''' <summary>
    ''' Left unmarked so that argumentExists can search again from a clean copy; only the array
    ''' constructor assigns it, and only when the array is not empty.
    ''' </summary>
    Private original_args() As String

    ''' <summary>
    ''' Stays True only when the array constructor gets an empty array; both constructors otherwise
    ''' set it to False.
    ''' </summary>
    Private m_noArguments As Boolean = True
    Private m_help As Boolean = False
    ''' <summary>
    ''' Stays latest when /vs is absent or its value is not one of the listed years.
    ''' </summary>
    Private m_vsVersion As vsVersions = vsVersions.latest
    ''' <summary>
    ''' Stays unspecified unless /operation names an operation exactly; the path parsing below
    ''' depends on it.
    ''' </summary>
    Private m_operation As vsdocmanOperations = vsdocmanOperations.unspecified
    ' originally supported options
    Private m_solutionPath As String = ""
    Private m_projectPath As String = ""
    ' unit testing argument
    Private m_baseProjectName As String = ""
    ' since vdm 3.3 - 20.3.2008
    Private m_profileName As String = "default"

#Region "Properties"

    Friend ReadOnly Property noArguments() As Boolean
        Get
            Return Me.m_noArguments
        End Get
    End Property

    Friend ReadOnly Property help() As Boolean
        Get
            Return Me.m_help
        End Get
    End Property

    Friend ReadOnly Property vsVersion() As vsVersions
        Get
            Return Me.m_vsVersion
        End Get
    End Property

    Friend ReadOnly Property operation() As vsdocmanOperations
        Get
            Return Me.m_operation
        End Get
    End Property

    ' originally supported options
    Friend ReadOnly Property solutionPath() As String
        Get
            Return Me.m_solutionPath
        End Get
    End Property

    Friend ReadOnly Property projectPath() As String
        Get
            Return Me.m_projectPath
        End Get
    End Property

    ' unit testing argument
    Friend ReadOnly Property baseProjectName() As String
        Get
            Return Me.m_baseProjectName
        End Get
    End Property

    ' since vdm 3.3 - 20.3.2008
    Friend ReadOnly Property profileName() As String
        Get
            Return Me.m_profileName
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Builds settings without parsing; original_args stays Nothing here.
    ''' </summary>
    Public Sub New(ByVal vsVersion As vsVersions, ByVal operation As vsdocmanOperations, _
                   ByVal solPath As String, ByVal projPath As String, ByVal baseProjName As String, ByVal profile As String)

        Me.m_vsVersion = vsVersion
        Me.m_operation = operation
        Me.m_solutionPath = solPath
        Me.m_projectPath = projPath
        Me.m_baseProjectName = baseProjName
        Me.m_profileName = profile
        Me.m_noArguments = False

    End Sub

    Public Sub New(ByVal args() As String)

        ' An empty array returns before parsing, so every field keeps its default.
        If args.Length = 0 Then
            Me.m_noArguments = True
            Exit Sub
        Else
            Me.m_noArguments = False
        End If

        original_args = args
        ' Parsing marks elements of this clone, so the caller's array and original_args keep their
        ' original text.
        Dim argsCopy() As String = DirectCast(args.Clone(), String())

        ' The switch name matches in any case, but the value must match exactly: "/VS 2010" gives
        ' vs2010, while "/vs 2017" keeps latest.
        Dim vsVersArg As String = getArgValue(argsCopy, "/vs", True)
        If vsVersArg = "2002" Then
            Me.m_vsVersion = vsVersions.vs2002
        ElseIf vsVersArg = "2003" Then
            Me.m_vsVersion = vsVersions.vs2003
        ElseIf vsVersArg = "2005" Then
            Me.m_vsVersion = vsVersions.vs2005
        ElseIf vsVersArg = "2008" Then
            Me.m_vsVersion = vsVersions.vs2008
        ElseIf vsVersArg = "2010" Then
            Me.m_vsVersion = vsVersions.vs2010
        ElseIf vsVersArg = "2012" Then
            Me.m_vsVersion = vsVersions.vs2012
        ElseIf vsVersArg = "2013" Then
            Me.m_vsVersion = vsVersions.vs2013
        ElseIf vsVersArg = "2015" Then
            Me.m_vsVersion = vsVersions.vs2015
        End If

        ' Case matters for the value: "compilesolution" leaves the operation unspecified.
        Dim operArg As String = getArgValue(argsCopy, "/operation", True)
        If operArg = "compileProject" Then
            Me.m_operation = vsdocmanOperations.compileProject
        ElseIf operArg = "compileSolution" Then
            Me.m_operation = vsdocmanOperations.compileSolution
        ElseIf operArg = "compileSolutionToSingle" Then
            Me.m_operation = vsdocmanOperations.compileSolutionToSingle
        End If

        Dim profileArg As String = getArgValue(argsCopy, "/profile", True)
        If profileArg.Length > 0 Then
            Me.m_profileName = profileArg
        End If

        ' Empty when /baseProject is absent or is the last element.
        Me.m_baseProjectName = getArgValue(argsCopy, "/baseProject", True)

        ' /? takes no value; getArgValue returns "yes" when it is found.
        Me.m_help = getArgValue(argsCopy, "/?", False).Length > 0

        ' The path must be the last element. For example,
        ' {"/operation","compileProject","C:\a.vbproj"} gives that project path. For
        ' {"/operation","compileProject","/vs","2008"}, the last element is the marked " * 2008",
        ' so the path stays empty.
        Select Case Me.operation
            Case vsdocmanOperations.compileProject
                ' get project path (the last unmarked argument)
                If argsCopy.Length > 0 Then
                    Dim projPath As String = argsCopy(argsCopy.Length - 1)
                    If Not projPath.StartsWith(" * ") Then
                        Me.m_projectPath = projPath
                    End If
                End If

            Case vsdocmanOperations.compileSolution, vsdocmanOperations.compileSolutionToSingle
                ' get solution path (the last unmarked argument)
                If argsCopy.Length > 0 Then
                    Dim solPath As String = argsCopy(argsCopy.Length - 1)
                    If Not solPath.StartsWith(" * ") Then
                        Me.m_solutionPath = solPath
                    End If
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Returns the value after the first matching switch, or "yes" when no value is needed, and ""
    ''' when there is no match or the switch is last. It marks the matched elements in the caller's
    ''' array in place. The next element is taken as the value even if it is another switch, so
    ''' "/profile /vs" makes "/vs" the profile.
    ''' </summary>
    Private Function getArgValue(ByVal args() As String, ByVal argName As String, ByVal requiresValue As Boolean) As String
        Dim retVal As String = ""

        argName = argName.ToLower()

        ' find argName
        For i As Integer = 0 To args.Length - 1
            If args(i).ToLower() = argName Then
                ' mark argument
                args(i) = " * " + args(i)
                If requiresValue Then
                    ' find and get value
                    If i < args.Length - 1 Then
                        retVal = args(i + 1)
                        ' mark value
                        args(i + 1) = " * " + args(i + 1)
                    End If
                Else
                    retVal = "yes"
                End If
                Exit For
            End If
        Next

        Return retVal

    End Function

    ''' <summary>
    ''' Works on a new clone each call, so earlier markings never hide a switch from later checks.
    ''' </summary>
    Friend Function argumentExists(ByVal argName As String) As Boolean

        Dim argsCopy() As String = DirectCast(Me.original_args.Clone(), String())
        Return getArgValue(argsCopy, argName, False).Length > 0

    End Function

End Class
