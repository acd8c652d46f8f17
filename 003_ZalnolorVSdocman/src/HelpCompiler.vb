' Generates help output for one project or a whole solution. It loads the profile's template,
' builds a CommentRepository over the code model, fills template variables, and then writes
' project, contents, index and topic files through FileSaver. CompileProject and CompileSolution
' are the two entry points, and both begin with InitializeProfile, which creates the
' TemplateExpander that every later step reads and writes. Analysis runs in a fixed order (comment
' inheritance, ambiguity flags, index, index links, TOC lists) because each step reads flags or
' collections set by the one before. The SPLIT template value picks either one file per topic or a
' single appended file; the single file is ordered by a recursive walk over per-kind topic
' collections. Callers check FileSaver._errorReported after writes, and on an error Abort drops
' the template, profile and preferences.
Imports System.IO
Imports EnvDTE
Imports EnvDTE80
Imports Zalnolor.VSdocman.Settings

Friend Class HelpCompiler

#Region " DECLARATIONS & PROPERTIES "

    ''' <summary>
    ''' Topics of the current index as built by BuildIndex. The split writer iterates it and the
    ''' single writer flattens it. CompileSolution swaps it between per-project sets and the
    ''' solution-wide set.
    ''' </summary>
    Private _topics As TopicCollection

    Private _licenseState As TriState = TriState.True
    Private ReadOnly Property IsLicensed() As Boolean
        Get
            If _licenseState = TriState.True Then
                If EditorBusyState.IsValid() = True Then
                    _licenseState = TriState.Unknown
                Else
                    _licenseState = TriState.False
                End If
            End If
            Return _licenseState = TriState.Unknown
        End Get
    End Property

    ''' <summary>Indicates that generation process was terminated by user.</summary>
    Private _aborted As Boolean = True

    ''' <summary>Indicates that generation process was terminated by user.</summary>
    Private Property IsAborted() As Boolean
        Get
            Return _aborted
        End Get
        Set(ByVal value As Boolean)
            _aborted = value
        End Set
    End Property

    ''' <summary>
    ''' Profile whose settings are being applied. CompileSolution reassigns it to each project and
    ''' back to the common profile, so every read of CurrentProject or ResolvedOutputPath depends on
    ''' where in that loop the code is running.
    ''' </summary>
    Private _currentProfile As ProjectProfile

    ''' <summary>Active project profile.</summary>
    Private Property CurrentProfile() As ProjectProfile
        Get
            Return _currentProfile
        End Get
        Set(ByVal value As ProjectProfile)
            _currentProfile = value
        End Set
    End Property

    Private _preferences As Settings.Preferences

    Private ReadOnly Property UserPreferences() As Settings.Preferences
        Get
            Return _preferences
        End Get
    End Property

    Private ReadOnly Property CurrentProject() As EnvDTE.Project
        Get
            ' Returns Nothing when no profile is set, for example after Abort. Reads of
            ' CurrentProject therefore belong between InitializeProfile and Abort.
            If CurrentProfile Is Nothing = True Then Return Nothing
            Return CurrentProfile.Project
        End Get
    End Property

    ''' <summary>
    ''' Created anew by InitializeProfile and set to Nothing by Abort. Every Template call in this
    ''' class assumes it is set.
    ''' </summary>
    Private _template As TemplateExpander = Nothing
    ''' <summary>Reference to LDT.</summary>
    Friend ReadOnly Property Template() As TemplateExpander
        Get
            Return _template
        End Get
    End Property

    ''' <summary>
    ''' Converter that TextConverter returns while no template exists yet.
    ''' </summary>
    Private ReadOnly _defaultConverter As ITextConverter = New FileHost

    Private _linkFormatter As ITextConverter

    Private ReadOnly Property TextConverter() As ITextConverter
        Get
            ' Before a template exists this yields the FileHost default. Once a template exists, a
            ' LinkTextFormatter over it is built on the first request, and that same instance is
            ' returned on every later request.
            If Template Is Nothing = True Then Return _defaultConverter
            If _linkFormatter Is Nothing Then
                _linkFormatter = New LinkTextFormatter(Template)
            End If
            Return _linkFormatter
        End Get
    End Property

    ''' <summary>Collection of method topics.</summary>
    Private _methodTopics As New TopicCollection
    ''' <summary>Collection of event topics.</summary>
    Private _eventTopics As New TopicCollection
    ''' <summary>Collection of field topics.</summary>
    Private _fieldTopics As New TopicCollection
    ''' <summary>Collection of variable topics.</summary>
    Private _variableTopics As New TopicCollection
    ''' <summary>Collection of form topics.</summary>
    Private _formTopics As New TopicCollection
    ''' <summary>Collection of class type topics.</summary>
    Private _classTopics As New TopicCollection
    ''' <summary>Collection of module type topics - VB only.</summary>
    Private _moduleTopics As New TopicCollection
    ''' <summary>Collection of delegate topics.</summary>
    Private _delegateTopics As New TopicCollection
    ''' <summary>Collection of interface topics.</summary>
    Private _interfaceTopics As New TopicCollection
    ''' <summary>Collection of enum type topics.</summary>
    Private _enumTopics As New TopicCollection
    ''' <summary>Collection of property topics.</summary>
    Private _propertyTopics As New TopicCollection
    ''' <summary>Collection of structure type topics.</summary>
    Private _structureTopics As New TopicCollection
    ''' <summary>Collection of namespace topics.</summary>
    Private _namespaceTopics As New TopicCollection

#End Region

#Region " INITIALIZATION "
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="prefs">Reference to global preferences.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal prefs As Preferences)
        ' The preferences passed here are the only value UserPreferences ever returns; apart from
        ' this constructor, only Abort assigns the field, and it clears it.
        _preferences = prefs
    End Sub

    ''' <summary>
    ''' Called when: 
    ''' ---prior to starting generation process, given profile will be processed
    ''' ---prior to starting preview process, given profile is a proile of a currently previewed member
    ''' </summary>
    ''' <param name="profile">Project profile (Zalnolor.VSdocman.Settings.ProjectProfile).</param>
    ''' <remarks></remarks>
    Private Sub InitializeProfile(ByVal profile As ProjectProfile)
        ' Must run before any template access. It installs the profile, clears the name/index maps
        ' shared through HelpSettings so the run starts with empty maps, and replaces the
        ' TemplateExpander.
        CurrentProfile = profile

        HelpSettings.IndexByName.Clear()
        HelpSettings.NameByIndex.Clear()

        _template = New TemplateExpander(Me.CurrentProfile)
        ' Without a template path, the new expander is used as constructed, with no template file
        ' loaded.
        If CurrentProfile.templatePath Is Nothing = False Then
            Template.LoadTemplateFile(CurrentProfile.templatePath, CurrentProfile.templateLocale, False)
        End If
        _licenseState = TriState.True
        ' Starts the run with an empty document-include cache.
        DocumentIncluder.ResetCache()
    End Sub

    ''' <summary>
    ''' Called prior to starting generation process.
    ''' </summary>
    ''' <param name="dte">Visual Studio automation object.</param>
    ''' <param name="profile">Project profile (Zalnolor.VSdocman.Settings.ProjectProfile).</param>
    ''' <remarks>
    ''' </remarks>
    Friend Sub CompileProject(ByVal dte As DTE, ByVal profile As ProjectProfile, ByVal profiles As System.Collections.Generic.List(Of ProjectProfile))
        ' Single-project entry point. profile is the project to document. Of profiles, only the
        ' count and each project's name are used here: the count decides solution mode and the
        ' names build the group-project list.
        InitializeProfile(profile)

        ' The start time feeds the total-time line logged at the end.
        Dim tsBegin As DateTime = DateTime.Now

        HelpSettings.Logger.Write("Started: " & tsBegin.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
        HelpSettings.Logger.Write("")

        HelpSettings.Logger.WriteSeparator()

        'create output dir, if not exists
        If Directory.Exists(CurrentProfile.ResolvedOutputPath) = False Then
            ' A failure to create the folder logs the reason and ends the run before any analysis
            ' or template work.
            Try
                System.IO.Directory.CreateDirectory(CurrentProfile.ResolvedOutputPath)
            Catch ex As Exception
                HelpSettings.Logger.Write("Cannot create output directory: " & CurrentProfile.ResolvedOutputPath)
                HelpSettings.Logger.Write(ex.Message)
                Exit Sub
            End Try
        Else
            'output dir exists
            If CurrentProfile.emptyOutputFolder = True Then
                ' An existing folder is emptied only when the profile asks for it; a folder just
                ' created needs no clearing.
                ClearOutputFolder(CurrentProfile.ResolvedOutputPath)
            End If
        End If

        HelpSettings.ProgressDialog.SetStatus("Analysing the project")
        ' Called before any value of this run is read from or written to the template.
        Template.ResetState()

        ' Only an exact UTF-8 value, after trimming, selects UTF-8 output; any other text,
        ' including an empty value, selects ANSI. The mode is a FileSaver-wide setting and applies
        ' to every file written afterwards, including the XML documentation file.
        Dim encoding As String = StringHelper.TrimLeadingBlanks(Trim(Template.GetValue("CHAR-ENCODING", False)))

        If encoding <> "UTF-8" Then 'Not UTF-8 -> then ANSI
            FileSaver.CurrentEncodingMode = FileSaver.FileEncodingMode.Ansi
        Else 'Is UTF-8
            FileSaver.CurrentEncodingMode = FileSaver.FileEncodingMode.Utf8
        End If

        Dim tmpList As New List(Of ProjectProfile)
        tmpList.Add(CurrentProfile)
        ' The repository sees only this one profile. Comment text is converted through the
        ' TextConverter, which is the link formatter now that a template exists.
        Dim repository As CommentRepository = New CommentRepository(dte, tmpList, CurrentProfile.customTopics, UserPreferences, TextConverter)

        ' Initialize must come before inheritance and indexing, which both enumerate
        ' repository.AllItems.
        repository.Initialize()

        HelpSettings.ProgressDialog.SetStatus("Inheritting missing comments...")
        ' Inheritance runs first so the items that become topics in BuildIndex already carry their
        ' inherited comment lines and format.
        InheritMissingComments(repository)

        HelpSettings.ProgressDialog.SetStatus("Analysing duplicate members...")
        ' Flags must be set before BuildIndexLinks, which appends the parent name to the labels of
        ' members flagged as ambiguous.
        repository.AllItems.FlagAmbiguousMembers()

        HelpSettings.ProgressDialog.SetStatus("Analysing index...")
        ' _topics becomes the list that GenerateSplitOutput writes and GenerateSingleOutput
        ' flattens, and the index link list is built from it.
        _topics = BuildIndex(repository)
        Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))

        'create TOC tree
        HelpSettings.ProgressDialog.SetStatus("Analysing TOC...")
        ' Binds the TOC link-list variables and the custom-topic link list into the template.
        BuildLinkLists(repository)

        'supported platforms, platforms implemented, default topic link... (for multi var variables user provides just 1-based index not the variable name)
        Dim tagCount As Int32 = 1
        Dim userTagName As String
        ' Always sets exactly five variables, user-field1-name to user-field5-name, reading
        ' UserTags with a 1-based index. With two defined tags, fields 1 and 2 get those names and
        ' fields 3 to 5 are set to empty strings.
        Do
            userTagName = String.Empty
            If UserPreferences.UserTags.Count >= tagCount Then
                userTagName = UserPreferences.UserTags(tagCount).Name.Replace("$", "$$")
            End If
            Template.SetValue("user-field" & tagCount & "-name", userTagName)
            tagCount = tagCount + 1
        Loop Until tagCount > 5

        ' Each $ in a path is doubled before it is stored. Template values use $ as a markup
        ' marker (see the footer text in GetFooterText), so doubling keeps a literal $ in a path.
        Template.SetValue("HXCOMP-PATH", UserPreferences.hxcompPath.Replace("$", "$$"))
        Template.SetValue("HHC-PATH", UserPreferences.HhcPath.Replace("$", "$$"))
        ' Custom variables are passed through as they are, without the $ doubling applied to
        ' paths.
        Template.SetValue("CUSTOM-VAR1", CurrentProfile.customVar1)
        Template.SetValue("CUSTOM-VAR2", CurrentProfile.customVar2)
        Template.SetValue("CUSTOM-VAR3", CurrentProfile.customVar3)

        Dim solutionName As String = String.Empty
        ' The solution name is the solution file name without folder or extension; for example, a
        ' solution at C:\work\Shop.sln gives Shop. The safe variant replaces every character that
        ' is not a letter or digit with an underscore.
        solutionName = DteProjectHelper.GetSolutionPath(CurrentProject.DTE.Solution)
        solutionName = System.IO.Path.GetFileNameWithoutExtension(solutionName)
        Template.SetValue("SOLUTION-NAME", solutionName)
        Template.SetValue("SOLUTION-NAME-SAFE", GetSafeName(solutionName))
        Dim s As String = HelpSettings.CurrentDocPath
        ' The current documentation path goes in with $ doubled, like the other paths.
        Template.SetValue("VBDOC-PATH", s.Replace("$", "$$")) 'add path to VSDocMan folder

        s = CurrentProfile.ResolvedTemplateFolder
        Template.SetValue("TEMPLATE-PATH", s.Replace("$", "$$")) 'path to templates
        s = CurrentProfile.ResolvedExternalFilesFolder
        Template.SetValue("EXTERNAL-FILES-PATH", s.Replace("$", "$$")) 'path to files which will be copied to output dir
        Template.SetValue("OUTPUT-PATH", CurrentProfile.ResolvedOutputPath.Replace("$", "$$")) 'output dir

        Template.SetValue("HELP-TITLE", CurrentProfile.helpTitle)
        ' The footer depends on EditorBusyState.IsRegistered; see GetFooterText.
        Dim footerText As String = GetFooterText(repository)
        Template.SetValue("TOPIC-FOOTER", footerText)

        ' Platform support values are copied from the profile into the template without escaping.
        Template.SetValue("SUPPORTED-PLATFORMS", CurrentProfile.supportedPlatforms)
        Template.SetValue("SUPPORTED-NET-FRAMEWORK", CurrentProfile.supportedNetFramework)
        Template.SetValue("SUPPORTED-NET-FRAMEWORK-CLIENT-PROFILE", CurrentProfile.supportedNetFrameworkClientProfile)
        Template.SetValue("SUPPORTED-PORTABLE-CLASS-LIBRARY", CurrentProfile.supportedPortableClassLibrary)
        Template.SetValue("SUPPORTED-NET-FOR-WINSTORE-APPS", CurrentProfile.supportedNetForWindowsStoreApps)
        Template.SetValue("SUPPORTED-NET-CF", CurrentProfile.supportedNetCompactFramework)
        Template.SetValue("SUPPORTED-XNA-FRAMEWORK", CurrentProfile.supportedXnaFramework)

        Template.SetValue("SUPPORTED-OTHERS", CurrentProfile.supportedOthers)
        ' DEFAULT-TOPIC-LINK is empty when FindDefaultTopic finds no default among the custom
        ' topics.
        Dim defaultTopic As Topic2 = Topic2.FindDefaultTopic(repository._customTopics)
        If defaultTopic Is Nothing = False Then
            Template.SetValue("DEFAULT-TOPIC-LINK", defaultTopic.EncodedLink)
        Else
            Template.SetValue("DEFAULT-TOPIC-LINK", String.Empty)
        End If

        'CONFIGURE GP LIST
        Template.SetValue("COMPILING-SOLUTION-TO-SINGLE", String.Empty)
        Dim groupProjects As New EntryCollection
        ' Solution mode is inferred only from the number of profiles: more than one means several
        ' projects are documented together.
        Dim isSolutionBuild As Boolean = (profiles.Count > 1)
        If isSolutionBuild = True Then
            ' Each project becomes a DocReference whose cref is the project name prefixed with ^,
            ' the same prefix used for external file links.
            For Each groupProfile As ProjectProfile In profiles
                Dim groupMember As EnvDTE.Project = groupProfile.Project

                Dim newItem As New DocReference(repository)
                newItem.CrefName = "^" & groupMember.Name
                groupProjects.Add(newItem)
            Next
        End If
        ' Always set, so in single-project mode the templates see an empty list.
        Template.SetObjectValue("GROUP-PROJECTS-LIST", groupProjects)

        'prepare list of external files
        Template.SetObjectValue("EXTERNAL-FILES-LIST", GetExternalFiles(repository))

        ' When enabled, an XML documentation file for the project is written before any help
        ' output; see WriteXmlDocumentation for where it goes.
        If CurrentProfile.comWriteDescription = True Then
            HelpSettings.ProgressDialog.SetStatus("assembly XML documentation file...")
            WriteXmlDocumentation(CurrentProject, repository)
        End If

        ' A SPLIT value of exactly 0 puts everything into one appended file; any other value
        ' writes one file per topic.
        If Template.GetValue("SPLIT", False).Equals("0") Then
            GenerateSingleOutput(repository, isSolutionBuild)
        Else
            GenerateSplitOutput(repository, isSolutionBuild)
        End If

        HelpSettings.Logger.Write("")
        ' The member summary and timing are logged even after an abort, because both generators
        ' return normally after calling Abort and this logging needs neither the template nor the
        ' profile.
        HelpSettings.Logger.Write(CompiledMembersReport.BuildMemberSummary(repository, False))

        Dim tsEnd As DateTime = DateTime.Now
        HelpSettings.Logger.Write("Finished: " & tsEnd.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
        Dim span As TimeSpan = tsEnd.Subtract(tsBegin)
        HelpSettings.Logger.Write("Total time: " & FormatTimeSpan(span))
    End Sub

    ''' <summary>
    ''' Days and hours appear only when nonzero; minutes and seconds always appear. For example, 1
    ''' day 2 h 5 min 7 s gives "1 day 2 hours 5 min 7 sec ", and 42 s gives "0 min 42 sec ". Both
    ''' end with a trailing space.
    ''' </summary>
    Private Function FormatTimeSpan(ByVal span As TimeSpan) As String
        Dim result As String = String.Empty
        If span.Days = 1 Then
            result += "1 day "
        ElseIf span.Days > 1 Then
            result = result & CStr(span.Days) & " days "
        End If

        If span.Hours = 1 Then
            result += "1 hour "
        ElseIf span.Hours > 1 Then
            result = result & CStr(span.Hours) & " hours "
        End If

        result = result & CStr(span.Minutes) & " min "
        result = result & CStr(span.Seconds) & " sec "
        Return result
    End Function

    ''' <summary>
    ''' Deletes the top-level files, then each subfolder with all its contents. The first failure
    ''' logs the folder and error and stops, leaving later entries in place; the caller goes on with
    ''' the run either way.
    ''' </summary>
    Private Sub ClearOutputFolder(ByVal folder As String)
        Try
            Dim files() As String = System.IO.Directory.GetFiles(folder)
            Dim dirs() As String = System.IO.Directory.GetDirectories(folder)

            For Each fName As String In files
                System.IO.File.Delete(fName)
            Next 'file
            For Each dName As String In dirs
                System.IO.Directory.Delete(dName, True)
            Next 'dir
        Catch e As Exception
            HelpSettings.Logger.Write("Cannot delete all files in output directory: " & folder)
            HelpSettings.Logger.Write(e.Message)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Merges the solution-wide common profile into CurrentProfile and refreshes the template
    ''' variables derived from it. CompileSolution calls it whenever CurrentProfile changes,
    ''' including when the common profile itself is current, so the template values follow the
    ''' profile in use.
    ''' </summary>
    Private Sub ApplyCommonProfile(ByVal repository As CommentRepository, ByVal commonProfile As CommonProfile)
        ' These five property names are added to the common profile's selection before CopyTo
        ' runs. The extended list is stored back, so the change stays on commonProfile across
        ' calls; the Contains check keeps repeated calls from adding duplicates.
        Dim nonOverwritablePs As String() = _
        New String() {"helpTitle", "templatePath", "fileNamingConvention", "customTopics", "emptyOutputFolder"}

        Dim selectedPsCopy As New List(Of String)(commonProfile.SelectedProperties)
        For Each n As String In nonOverwritablePs
            If selectedPsCopy.Contains(n) = False Then selectedPsCopy.Add(n)
        Next
        commonProfile.SelectedProperties = selectedPsCopy

        ' Project and code-file selection are captured before CopyTo and put back after it, so
        ' each profile keeps its own project and files whatever CopyTo copies.
        Dim project As EnvDTE.Project = CurrentProfile.Project
        Dim selectedFiles As ProjectItemCollection = CurrentProfile.SelectedCodeFiles

        'add properties from external profile which are marked to be automatically inherited 
        'or which are not present in the current profile
        'but do not overwrite those specified in nonOverwritablePs
        commonProfile.CopyTo(CurrentProfile, commonProfile.SelectedProperties)

        CurrentProfile.Project = project
        CurrentProfile.SelectedCodeFiles = selectedFiles

        ' The project-name variables come from commonProfile.Project, so PROJECT-NAME and
        ' PROJECT-NAME-SAFE are the same whichever project profile is current.
        Dim projectName As String = DteProjectHelper.GetFolderName(commonProfile.Project.Name)
        Template.SetValue("PROJECT-NAME", projectName)
        Template.SetValue("PROJECT-NAME-SAFE", GetSafeName(projectName))
        Dim solutionName As String = DteProjectHelper.GetSolutionPath(CurrentProject.DTE.Solution)
        solutionName = System.IO.Path.GetFileNameWithoutExtension(solutionName)
        Template.SetValue("SOLUTION-NAME", solutionName)
        Template.SetValue("SOLUTION-NAME-SAFE", GetSafeName(solutionName))
        Dim s As String = HelpSettings.CurrentDocPath
        Template.SetValue("VBDOC-PATH", s.Replace("$", "$$")) 'add path to VSDocMan folder

        ' Template folder and output path are always taken from the common profile, so every
        ' project shares one template set and one output folder.
        CurrentProfile.templateFolder = commonProfile.ResolvedTemplateFolder
        s = CurrentProfile.ResolvedTemplateFolder
        Template.SetValue("TEMPLATE-PATH", s.Replace("$", "$$")) 'path to templates

        CurrentProfile.outputPath = commonProfile.ResolvedOutputPath
        Template.SetValue("OUTPUT-PATH", CurrentProfile.ResolvedOutputPath.Replace("$", "$$")) 'output dir

        ' HELP-TITLE also comes from the common profile, not from the project being processed.
        Template.SetValue("HELP-TITLE", commonProfile.helpTitle)

        'default topic link... (for multi var variables user provides just 1-based index not the variable name)
        Dim defaultTopic As Topic2 = Topic2.FindDefaultTopic(commonProfile.customTopics)
        If defaultTopic Is Nothing = False Then
            Template.SetValue("DEFAULT-TOPIC-LINK", defaultTopic.EncodedLink)
        Else
            Template.SetValue("DEFAULT-TOPIC-LINK", String.Empty)
        End If

        Dim groupProjects As New EntryCollection
        ' The group-project list is always bound to an empty collection here, whatever was set for
        ' it before.
        Template.SetObjectValue("GROUP-PROJECTS-LIST", groupProjects)

        'prepare list of external files
        If commonProfile.IsPropertySelected("externalFilesFolder") = True Then
            CurrentProfile.externalFilesFolder = commonProfile.ResolvedExternalFilesFolder
        End If
        s = CurrentProfile.ResolvedExternalFilesFolder
        Template.SetValue("EXTERNAL-FILES-PATH", s.Replace("$", "$$")) 'path to files which will be copied to output dir
        Template.SetObjectValue("EXTERNAL-FILES-LIST", GetExternalFiles(repository))

        ' The footer is recomputed on each call, through the same registration check as in
        ' CompileProject.
        Dim footerText As String = GetFooterText(repository)
        Template.SetValue("TOPIC-FOOTER", footerText)
    End Sub

    ''' <summary>
    ''' Creates a valid name for the output HTML help file.
    ''' Only letters and digits are allowed.
    ''' Other characters are replaces with '_'.
    ''' </summary>
    ''' <param name="name">Desired project name</param>
    ''' <returns>Valid output file name</returns>
    ''' <remarks></remarks>
    Private Function GetSafeName(ByVal name As String) As String
        ' Keeps the length and maps every character that Char.IsLetterOrDigit rejects to an
        ' underscore, so "My App.Core-2" becomes "My_App_Core_2". Non-ASCII letters pass through
        ' because the test is Unicode-aware, and an empty name gives an empty result.
        Dim sourceLen As Int32 = name.Length
        Dim tmpString As New System.Text.StringBuilder

        Dim i As Int32
        For i = 0 To sourceLen - 1
            Dim c As Char = name.Chars(i)
            If Char.IsLetterOrDigit(c) = False Then
                tmpString.Append("_"c)
            Else
                tmpString.Append(c)
            End If
        Next

        Return tmpString.ToString
    End Function

    Private Function GetFooterText(ByVal repository As CommentRepository) As String
        ' When IsRegistered is true, the footer comes from DynamicCodeLoader, given a comment
        ' reader with no member set. Otherwise a fixed notice written in template markup is
        ' returned, and any configured footer is not used.
        If EditorBusyState.IsRegistered() Then
            Dim reader As XmlCommentReader = New XmlCommentReader(CurrentProfile, UserPreferences, repository)
            reader.Member = Nothing
            Return DynamicCodeLoader.GetFormattedFooter(reader)
        Else
            Dim unregVerMsg As String = "$color$FF0000$color2$" & _
                "Generated with unregistered version of $LS$http://www.docvendor.example/vsdocman/overview.html$LE$VSdocman$EL$" & _
                "$color3$$EOL$" & _
                "Your own footer text will only be shown in registered version."
            Return unregVerMsg
        End If
    End Function
#End Region

#Region " CODE COMPILING "

    ''' <summary>
    ''' Called prior to starting generation process.
    ''' </summary>
    ''' <param name="dte">Visual Studio automation object.</param>
    ''' <remarks>
    ''' </remarks>
    Friend Sub CompileSolution(ByVal dte As DTE, ByVal profiles As System.Collections.Generic.List(Of ProjectProfile), ByVal commonProfile As CommonProfile)
        ' Solution-wide entry point that documents all profiles into one output. The common
        ' profile receives the DTE solution and is made current first, so output-folder handling,
        ' encoding and the initial custom variables follow it. Pass 1 analyses all projects
        ' together and writes the top-level project, contents and index files. Pass 2 switches to
        ' each project in turn, recomputes its analysis and writes its member topics. Custom
        ' topics come last, followed in single-file mode by the topic tree and the index.
        commonProfile.Solution = dte.Solution
        InitializeProfile(commonProfile)

        Dim tsBegin As DateTime = DateTime.Now

        HelpSettings.Logger.Write("Started: " & tsBegin.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
        HelpSettings.Logger.Write("")

        'create output dir, if not exists
        If Directory.Exists(commonProfile.ResolvedOutputPath) = False Then
            ' As in CompileProject, a failed creation logs the error and returns before the
            ' template is used.
            Try
                System.IO.Directory.CreateDirectory(commonProfile.ResolvedOutputPath)
            Catch ex As Exception
                HelpSettings.Logger.Write("Cannot create output directory: " & commonProfile.ResolvedOutputPath)
                HelpSettings.Logger.Write(ex.Message)
                Exit Sub
            End Try
        Else
            'output dir exists
            If commonProfile.emptyOutputFolder = True Then
                ClearOutputFolder(commonProfile.ResolvedOutputPath)
            End If
        End If

        ' Called before any template value of this run is read or set.
        Template.ResetState()

        Dim encoding As String = StringHelper.TrimLeadingBlanks(Trim(Template.GetValue("CHAR-ENCODING", False)))

        ' Same rule as in CompileProject: only an exact UTF-8 value selects UTF-8, and anything
        ' else selects ANSI.
        If encoding <> "UTF-8" Then 'Not UTF-8 -> then ANSI
            FileSaver.CurrentEncodingMode = FileSaver.FileEncodingMode.Ansi
        Else 'Is UTF-8
            FileSaver.CurrentEncodingMode = FileSaver.FileEncodingMode.Utf8
        End If

        Template.SetValue("CUSTOM-VAR1", commonProfile.customVar1)
        Template.SetValue("CUSTOM-VAR2", commonProfile.customVar2)
        Template.SetValue("CUSTOM-VAR3", commonProfile.customVar3)

        'PASS 1
        HelpSettings.Logger.Write("Pass 1")
        'analyse all projects of the solution
        Dim repository As CommentRepository = New CommentRepository(dte, profiles, CurrentProfile.customTopics, UserPreferences, TextConverter)

        ' Every profile object is merged with the common profile before repository.Initialize
        ' runs, so each one already has the shared template folder, output path and selected
        ' properties when the repository reads the profiles.
        For Each profile As ProjectProfile In profiles
            CurrentProfile = profile
            ApplyCommonProfile(repository, commonProfile)
        Next

        ' The common profile is made current again so the solution-wide index, TOC and top-level
        ' files are built under its settings.
        CurrentProfile = commonProfile
        repository.Initialize()
        ApplyCommonProfile(repository, commonProfile)

        HelpSettings.ProgressDialog.SetStatus("Analysing duplicate members...")
        ' Ambiguity flags must exist before BuildIndexLinks reads HasAmbiguousName.
        repository.AllItems.FlagAmbiguousMembers()
        HelpSettings.ProgressDialog.SetStatus("Analysing index...")
        _topics = BuildIndex(repository)
        Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))

        'create TOC tree
        HelpSettings.ProgressDialog.SetStatus("Analysing TOC...")
        BuildLinkLists(repository)

        ' Keeps the solution-wide topic set. Pass 2 overwrites _topics per project, single-file
        ' generation looks topics up here by Id, and the set becomes _topics again before the
        ' final tree walk and index.
        Dim solutionTopics As TopicCollection = _topics

        ' Signals to the templates that the whole solution goes into one output; CompileProject
        ' sets this variable to an empty string.
        Template.SetValue("COMPILING-SOLUTION-TO-SINGLE", "yes")

        ' Every top-level file is named after the common profile's project folder name plus the
        ' extension taken from the template.
        Dim projectName As String = DteProjectHelper.GetFolderName(commonProfile.Project.Name)

        ' The shared error flag is reset so that only failures from this run stop it.
        FileSaver._errorReported = False
        'generate project, contents and index
        If Not Template.GetValue("SPLIT", False).Equals("0") Then
            HelpSettings.ProgressDialog.SetStatus("project file...")
            Dim fileExt As String = Template.GetValue("PROJECT-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-project-body", False))

            ' Every write is followed by a check of the flag; on an error the run aborts and
            ' returns at once.
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            HelpSettings.ProgressDialog.SetStatus("contents...")
            fileExt = Template.GetValue("CONTENTS-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-contents-body", False))
            If FileSaver._errorReported = False Then
                HelpSettings.ProgressDialog.SetStatus("index...")
                fileExt = Template.GetValue("INDEX-EXT", False)
                WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-index-body", False))
                If FileSaver._errorReported = True Then
                    Abort()
                    Exit Sub
                End If
            Else
                Abort()
                Exit Sub
            End If
        Else
            HelpSettings.ProgressDialog.SetStatus("project file...")
            Dim fileExt As String = Template.GetValue("PROJECT-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-project-body", False))

            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            HelpSettings.ProgressDialog.SetStatus("contents...")
            ' The TOC lists are rebound immediately before the contents body is appended.
            BuildLinkLists(repository)
            AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-contents-body", False))
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If
        End If

        Dim memberFileExt As String = Template.GetValue("MEMBER-EXT", False)

        'PASS 2
        HelpSettings.Logger.Write("Pass 2")
        ' Pass 2, run once per project. The common profile is merged in again, the repository is
        ' pointed at this project, and inheritance, ambiguity flags, index and TOC are recomputed,
        ' so from here _topics holds this project's topics.
        For Each profile As ProjectProfile In profiles
            Me.CurrentProfile = profile
            ApplyCommonProfile(repository, commonProfile)

            HelpSettings.Logger.WriteSeparator()
            HelpSettings.Logger.Write("Project: " & DteProjectHelper.GetFolderName(Me.CurrentProject.Name))
            'compile help files of all projects in the group
            HelpSettings.ProgressDialog.SetStatus("Analysing the project...")
            ' The project is set on the repository for the analysis steps that follow; it is set
            ' back to Nothing before topic generation.
            repository.CurrentProject = CurrentProject
            HelpSettings.ProgressDialog.SetStatus("Inheritting missing comments...")
            InheritMissingComments(repository)
            HelpSettings.ProgressDialog.SetStatus("Analysing duplicate members...")
            repository.AllItems.FlagAmbiguousMembers()
            HelpSettings.ProgressDialog.SetStatus("Analysing index...")
            _topics = BuildIndex(repository)
            Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))

            'create TOC tree
            HelpSettings.ProgressDialog.SetStatus("Analysing TOC...")
            BuildLinkLists(repository)

            'supported platforms, platforms implemented, default topic link... (for multi var variables user provides just 1-based index not the variable name)
            Dim tagCount As Int32 = 1
            Dim userTagName As String
            ' The same five user-field names as in CompileProject are set on every pass.
            Do
                userTagName = String.Empty
                If UserPreferences.UserTags.Count >= tagCount Then
                    userTagName = UserPreferences.UserTags(tagCount).Name.Replace("$", "$$")
                End If
                Template.SetValue("user-field" & tagCount & "-name", userTagName)
                tagCount = tagCount + 1
            Loop Until tagCount > 5


            ' These per-project values replace what the common profile set, so each project's
            ' topics are rendered with its own platforms and custom variables.
            Template.SetValue("HXCOMP-PATH", UserPreferences.hxcompPath.Replace("$", "$$"))
            Template.SetValue("HHC-PATH", UserPreferences.HhcPath.Replace("$", "$$"))
            Template.SetValue("CUSTOM-VAR1", CurrentProfile.customVar1)
            Template.SetValue("CUSTOM-VAR2", CurrentProfile.customVar2)
            Template.SetValue("CUSTOM-VAR3", CurrentProfile.customVar3)
            Template.SetValue("SUPPORTED-PLATFORMS", CurrentProfile.supportedPlatforms)
            Template.SetValue("SUPPORTED-NET-FRAMEWORK", CurrentProfile.supportedNetFramework)
            Template.SetValue("SUPPORTED-NET-FRAMEWORK-CLIENT-PROFILE", CurrentProfile.supportedNetFrameworkClientProfile)
            Template.SetValue("SUPPORTED-PORTABLE-CLASS-LIBRARY", CurrentProfile.supportedPortableClassLibrary)
            Template.SetValue("SUPPORTED-NET-FOR-WINSTORE-APPS", CurrentProfile.supportedNetForWindowsStoreApps)
            Template.SetValue("SUPPORTED-NET-CF", CurrentProfile.supportedNetCompactFramework)
            Template.SetValue("SUPPORTED-XNA-FRAMEWORK", CurrentProfile.supportedXnaFramework)
            Template.SetValue("SUPPORTED-OTHERS", CurrentProfile.supportedOthers)

            ' When the project enables it, its XML documentation file is written before its
            ' topics.
            If CurrentProfile.comWriteDescription = True Then
                HelpSettings.ProgressDialog.SetStatus("assembly XML documentation file...")
                WriteXmlDocumentation(CurrentProject, repository)
            End If

            '-----------------------------------
            'GENERATE MEMBER TOPIC

            'reset number of topics generated per individual project for preview
            repository.CurrentProject = Nothing

            ' In single mode each code topic is generated through the solution-wide topic with the
            ' same Id rather than through the per-project topic. Document windows flagged for the
            ' topic are closed right after it is generated.
            If Template.GetValue("SPLIT", False).Equals("0") Then
                For Each topic As Topic2 In _topics
                    If topic.HasCodeModel = True Then
                        Dim windowCloser As New DocumentWindowCloser
                        solutionTopics(topic.Id).Generate(repository, Template)
                        windowCloser.CloseWhenFlagged(topic, CurrentProject)
                    End If
                Next
            Else
                memberFileExt = Template.GetValue("MEMBER-EXT", False)
                ' Split mode writes each processed code topic to its own file, named EncodedLink
                ' plus the member extension. The error flag is checked before each topic, so a
                ' failure stops the run at the next topic, and windows are closed for every topic,
                ' written or not.
                If (_topics Is Nothing = False) AndAlso (_topics.Count > 0) Then
                    Dim windowCloser As New DocumentWindowCloser
                    For Each topic As Topic2 In _topics
                        If FileSaver._errorReported = True Then
                            Abort()
                            Exit Sub
                        End If

                        If topic.IsProcessed = True Then
                            If topic.HasCodeModel = True Then
                                HelpSettings.ProgressDialog.SetStatus(topic.Title)
                                WriteOutputFile(CurrentProfile.ResolvedOutputPath & "\" & topic.EncodedLink & memberFileExt, topic.Render(repository, Template))
                            End If
                        End If

                        windowCloser.CloseWhenFlagged(topic, CurrentProject)
                    Next 'group member topic
                End If
            End If
        Next

        ' After all projects, the common profile is current again for the custom topics and the
        ' final output.
        Me.CurrentProfile = commonProfile
        ApplyCommonProfile(repository, commonProfile)

        HelpSettings.Logger.WriteSeparator()

        '-----------------------------------
        'GENERATE CUSTOM TOPICS

        HelpSettings.ProgressDialog.SetStatus("Compiling custom topics...")
        HelpSettings.ProgressDialog.SetStatus("Analysing index...")
        ' Index and TOC are rebuilt under the common profile before the custom topics are
        ' rendered.
        _topics = BuildIndex(repository)
        Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))

        'create TOC tree
        HelpSettings.ProgressDialog.SetStatus("Analysing TOC...")
        BuildLinkLists(repository)

        Template.SetValue("HXCOMP-PATH", UserPreferences.hxcompPath.Replace("$", "$$"))
        Template.SetValue("HHC-PATH", UserPreferences.HhcPath.Replace("$", "$$"))
        Template.SetValue("CUSTOM-VAR1", CurrentProfile.customVar1)
        Template.SetValue("CUSTOM-VAR2", CurrentProfile.customVar2)
        Template.SetValue("CUSTOM-VAR3", CurrentProfile.customVar3)
        Template.SetValue("SUPPORTED-PLATFORMS", CurrentProfile.supportedPlatforms)
        Template.SetValue("SUPPORTED-NET-FRAMEWORK", CurrentProfile.supportedNetFramework)
        Template.SetValue("SUPPORTED-NET-FRAMEWORK-CLIENT-PROFILE", CurrentProfile.supportedNetFrameworkClientProfile)
        Template.SetValue("SUPPORTED-PORTABLE-CLASS-LIBRARY", CurrentProfile.supportedPortableClassLibrary)
        Template.SetValue("SUPPORTED-NET-FOR-WINSTORE-APPS", CurrentProfile.supportedNetForWindowsStoreApps)
        Template.SetValue("SUPPORTED-NET-CF", CurrentProfile.supportedNetCompactFramework)
        Template.SetValue("SUPPORTED-XNA-FRAMEWORK", CurrentProfile.supportedXnaFramework)
        Template.SetValue("SUPPORTED-OTHERS", CurrentProfile.supportedOthers)

        ' Custom topics come from repository._mergedTopics. Split mode writes each processed one
        ' to its own file; single mode generates each one through the solution-wide topic with the
        ' same Id.
        If Not Template.GetValue("SPLIT", False).Equals("0") Then
            memberFileExt = Template.GetValue("MEMBER-EXT", False)
            For Each topic As Topic2 In repository._mergedTopics
                If FileSaver._errorReported = True Then
                    Abort()
                    Exit Sub
                End If

                If topic.IsProcessed = True Then
                    HelpSettings.ProgressDialog.SetStatus(topic.Title)
                    WriteOutputFile(CurrentProfile.ResolvedOutputPath & "\" & topic.EncodedLink & memberFileExt, topic.Render(repository, Template))
                End If
            Next
        Else
            For Each topic As Topic2 In repository._mergedTopics
                Dim windowCloser As New DocumentWindowCloser
                solutionTopics(topic.Id).Generate(repository, Template)
                windowCloser.CloseWhenFlagged(topic, CurrentProject)
            Next
        End If

        ' The common profile is reapplied so the template reflects it again, and _topics is
        ' restored to the solution-wide set for the tree walk and the final index.
        ApplyCommonProfile(repository, commonProfile)
        _topics = solutionTopics

        If Template.GetValue("SPLIT", False).Equals("0") Then
            ' In single mode, the flattened solution topics are sorted into one collection per
            ' kind, and AppendTopicTree then looks up children in those collections by parent full
            ' name.
            Dim flatTopics As TopicCollection = _topics.Flatten()

            '-----------------------------------
            'GENERATE NEW MEMBER TOPICS

            _methodTopics = New TopicCollection
            ' The collections are replaced rather than cleared, so nothing from an earlier walk
            ' remains in them.
            _eventTopics = New TopicCollection
            _fieldTopics = New TopicCollection
            _variableTopics = New TopicCollection
            _formTopics = New TopicCollection
            _classTopics = New TopicCollection
            _moduleTopics = New TopicCollection
            _delegateTopics = New TopicCollection
            _interfaceTopics = New TopicCollection
            _enumTopics = New TopicCollection
            _propertyTopics = New TopicCollection
            _structureTopics = New TopicCollection
            _namespaceTopics = New TopicCollection

            If flatTopics Is Nothing = False Then

                For Each topic As Topic2 In flatTopics

                    If topic.HasCodeModel = True Then
                        Dim typeSelect As CodeMember2 = topic.CodeModel

                        ' Select Case True takes the first matching case, so a code model that
                        ' passes several TypeOf tests lands only in the first listed kind.
                        ' ClassElement splits three ways: modules, forms when the class is a
                        ' Windows Forms class and the profile shows forms separately, and ordinary
                        ' classes otherwise.
                        Select Case True
                            Case TypeOf typeSelect Is MethodMember, TypeOf typeSelect Is MethodDocumentation
                                _methodTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is DelegateMember
                                _delegateTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is PropertyDocumenter
                                _propertyTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is EnumDocElement
                                _enumTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is InterfaceElement
                                _interfaceTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is EventMember
                                _eventTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is VariableElement
                                _variableTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is FieldDocElement
                                _fieldTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is StructureDocElement
                                _structureTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is ClassElement
                                Dim itemWithParent As ClassElement = CType(typeSelect, ClassElement)
                                If itemWithParent.ElementKind = vsCMElement.vsCMElementModule Then
                                    _moduleTopics.AddTopic(topic)
                                Else
                                    If itemWithParent.IsWinFormClass = True And CurrentProfile.showFormsSeparate = True Then
                                        _formTopics.AddTopic(topic)
                                    Else
                                        _classTopics.AddTopic(topic)
                                    End If
                                End If
                            Case TypeOf typeSelect Is NamespaceDocElement
                                _namespaceTopics.AddTopic(topic)
                        End Select
                    End If
                Next 'custom topic

            End If

            '---------------------------------------
            'PREPARE INDEXES        

            'create custom topic's index files, this must be started after all normal elements are collected
            'dictionary must be reseted...
            For Each topic As Topic2 In repository._customTopics
                ' Each custom topic starts the walk at level 0, and child levels are derived from
                ' it. The walk must follow the classification above, which fills the collections
                ' it searches.
                topic.Level = 0
                AppendTopicTree(topic, projectName, Template.GetValue("PROJECT-EXT", False))
            Next

            ' One failed append during the walk stops the run here before the index is appended.
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            HelpSettings.ProgressDialog.SetStatus("index...")
            ' Index links are rebuilt from the solution-wide topics, and the index body is
            ' appended to the single output file that carries the project extension.
            Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))
            AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & Template.GetValue("PROJECT-EXT", False), Template.GetValue("vbdoc-index-body", False))
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If
        End If
        HelpSettings.ProgressDialog.SetStatus("external programs...")
        ' Runs the batch text from vbdoc-exec-after, passing the output folder along.
        ShellHelper.RunBatchFile(Template.GetValue("vbdoc-exec-after", False), CurrentProfile.ResolvedOutputPath)
        HelpSettings.ProgressDialog.SetStatus("Done")

        HelpSettings.Logger.Write("")
        Dim tsEnd As DateTime = DateTime.Now
        HelpSettings.Logger.Write("Finished: " & tsEnd.ToString("G", System.Globalization.DateTimeFormatInfo.InvariantInfo))
        Dim span As TimeSpan = tsEnd.Subtract(tsBegin)
        HelpSettings.Logger.Write("Total time: " & FormatTimeSpan(span))
    End Sub

    Private Sub AppendTopicTree(ByVal topic As Topic2, ByVal projectName As String, ByVal fileExt As String)
        ' Every recursion level checks the shared error flag first, so a single failed append ends
        ' the whole remaining walk without touching the template again.
        If FileSaver._errorReported = True Then
            Abort()
            Exit Sub
        End If

        ' Unprocessed topics are skipped together with their whole subtree; namespace placeholders
        ' are always expanded whether processed or not.
        If topic.IsProcessed = False AndAlso topic.IsNamespacePlaceholder = False Then Exit Sub

        If topic.IsNamespacePlaceholder = False Then
            'this is a normal custom topic
            AppendCustomTopic(topic, projectName, fileExt)
            ' Plain custom topics recurse into their own children; code-bound topics instead
            ' collect their children from the per-kind collections.
            If topic.HasCodeModel = False Then
                For Each childTopic As Topic2 In topic.Topics
                    childTopic.Level = topic.Level + 1
                    AppendTopicTree(childTopic, projectName, fileExt)
                Next
            Else
                ' Children are found by comparing each candidate's ParentFullName with this
                ' topic's Title, so a code-bound topic's title must be the full name of its
                ' element. For example, a class topic titled Shop.Order collects a method whose
                ' parent is Shop.Order.
                Dim autoLinkID As String = topic.Title
                Select Case True
                    ' Types and delegates list constructors first, then properties, the other
                    ' methods, events, nested types, enums, variables and fields. _methodTopics is
                    ' walked twice: the first walk keeps only constructors, and the second keeps
                    ' everything else, including method entries that are not MethodMember.
                    Case TypeOf topic.CodeModel Is ClassElement, TypeOf topic.CodeModel Is InterfaceElement, TypeOf topic.CodeModel Is StructureDocElement, TypeOf topic.CodeModel Is DelegateMember
                        For Each childTopic As Topic2 In _methodTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                If TypeOf childTopic.CodeModel Is MethodMember Then
                                    Dim itemWithParent As MethodMember = CType(childTopic.CodeModel, MethodMember)
                                    If itemWithParent.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                        childTopic.Level = topic.Level + 1
                                        AppendTopicTree(childTopic, projectName, fileExt)
                                    End If
                                End If
                            End If
                        Next
                        For Each childTopic As Topic2 In _propertyTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _methodTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                If TypeOf childTopic.CodeModel Is MethodMember Then
                                    Dim itemWithParent As MethodMember = CType(childTopic.CodeModel, MethodMember)
                                    If itemWithParent.FunctionKind <> vsCMFunction.vsCMFunctionConstructor Then
                                        childTopic.Level = topic.Level + 1
                                        AppendTopicTree(childTopic, projectName, fileExt)
                                    End If
                                Else
                                    childTopic.Level = topic.Level + 1
                                    AppendTopicTree(childTopic, projectName, fileExt)
                                End If
                            End If
                        Next
                        For Each childTopic As Topic2 In _eventTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _classTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _formTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _interfaceTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _structureTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _delegateTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _enumTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _variableTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _fieldTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                    ' Namespaces list only type-level children: classes, forms, interfaces,
                    ' modules, structures, delegates and enums. Other code kinds reach no case and
                    ' add no children.
                    Case TypeOf topic.CodeModel Is NamespaceDocElement
                        For Each childTopic As Topic2 In _classTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _formTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _interfaceTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _moduleTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _structureTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _delegateTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                        For Each childTopic As Topic2 In _enumTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendTopicTree(childTopic, projectName, fileExt)
                            End If
                        Next
                End Select
            End If
        Else
            'this is just a split point
            For Each childTopic As Topic2 In GetSplitChildren(topic)
                ' A placeholder writes no entry of its own; the namespaces it matches are written
                ' at the placeholder's own level.
                childTopic.Level = topic.Level
                AppendTopicTree(childTopic, projectName, fileExt)
            Next
        End If
    End Sub

    Private Sub AppendCustomTopic(ByVal topic As Topic2, ByVal projectName As String, ByVal fileExt As String)
        ' Appends the topic's Content as it stands, not a rendered body, to the single output
        ' file.
        HelpSettings.ProgressDialog.SetStatus(topic.Title)
        AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, topic.Content)
        If FileSaver._errorReported = True Then
            Abort()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Collects the namespace topics whose title fits the placeholder's path, as judged by
    ''' CheckNamespacePath, and returns them flattened. A topic that is not a placeholder, or a
    ''' missing namespace collection, gives an empty result.
    ''' </summary>
    Private Function GetSplitChildren(ByVal topic As Topic2) As TopicCollection
        Dim matchingTopics As New TopicCollection
        If topic.IsNamespacePlaceholder = True AndAlso _namespaceTopics Is Nothing = False Then
            For Each childTopic As Topic2 In _namespaceTopics
                If topic.CheckNamespacePath(childTopic.Title) = True Then
                    matchingTopics.AddTopic(childTopic)
                End If
            Next
        End If
        Return matchingTopics.Flatten
    End Function
#End Region

#Region " WRITING & COMPILING FILE "
    ''' <summary>
    ''' Writes content to fileName, splitting it into several files wherever
    ''' TemplateExpander.SpecialCharacters occurs. Text before the marker goes to fileName; the text
    ''' after it, up to the first CR, is trimmed and used as the next file name; the rest is handled
    ''' by a recursive call. For example, "A" + marker + "b.htm" + CR + "B" writes "A" to fileName
    ''' and "B" to b.htm.
    ''' </summary>
    Private Function WriteOutputFile(ByVal fileName As String, ByVal content As String) As Int32
        Dim result As Int32
        Try
            ' Result starts at 2 and is replaced by each FileSaver return value, so the value
            ' returned is that of the last write. Exceptions are swallowed, and callers check
            ' FileSaver._errorReported afterwards.
            result = 2
            Dim pos As Int32 = content.IndexOf(TemplateExpander.SpecialCharacters)

            'IF THE FILE IS NOT COMPOUND
            If pos < 0 Then
                'generate file
                result = FileSaver.WriteFile(fileName, content, False)
            Else 'IF IT IS COMPOUND...
                Dim firstPart As String = content.Substring(0, pos)
                ' The marker itself is dropped and appears in none of the files.
                Dim remainingContent As String = content.Substring(pos + TemplateExpander.SpecialCharacters.Length)

                Dim nextFileName As String
                pos = remainingContent.IndexOf(vbCr)

                ' Without a CR, everything after the marker is a file name, so that file is
                ' written with empty content.
                If pos < 0 Then
                    nextFileName = remainingContent.Trim
                    remainingContent = String.Empty
                Else
                    nextFileName = remainingContent.Substring(0, pos).Trim
                    ' Only the CR itself is skipped, so any character that follows it starts the
                    ' next file's content.
                    remainingContent = remainingContent.Substring(pos + 1)
                End If
                result = FileSaver.WriteFile(fileName, firstPart, False) 'generate file - smaller one
                ' The next file name is used exactly as written in the content, not joined to the
                ' output folder.
                result = WriteOutputFile(nextFileName, remainingContent) 'generate the rest of current file (recursion)
            End If
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Uses the same marker splitting as WriteOutputFile, but the first part is appended to
    ''' fileName. Every later part is passed to WriteOutputFile and so is written with WriteFile
    ''' rather than appended.
    ''' </summary>
    Private Function AppendOutputFile(ByVal fileName As String, ByVal content As String) As Integer
        Dim result As Integer
        Try
            result = 2
            Dim pos As Integer = content.IndexOf(TemplateExpander.SpecialCharacters)

            If pos < 0 Then 'IF THE FILE IS NOT COMPOUND
                result = FileSaver.AppendToFile(fileName, content, False) 'generate file
            Else 'IF IT IS COMPOUND...
                Dim firstPart As String = content.Substring(0, pos)
                Dim remainingContent As String = content.Substring(pos + TemplateExpander.SpecialCharacters.Length)

                Dim nextFileName As String
                pos = remainingContent.IndexOf(vbCr)

                If pos >= 0 Then
                    nextFileName = remainingContent.Substring(0, pos).Trim
                    remainingContent = remainingContent.Substring(pos + 1)
                Else
                    nextFileName = remainingContent.Trim
                    remainingContent = String.Empty
                End If

                result = FileSaver.AppendToFile(fileName, firstPart, False) 'generate file - smaller one
                result = WriteOutputFile(nextFileName, remainingContent) 'generate the rest of current file (recursion)
            End If
        Catch
        End Try

        Return result
    End Function

    Private Function GetExternalFiles(ByVal repository As CommentRepository) As EntryCollection
        Dim result As New EntryCollection

        ' Returns an empty list when the external-files folder does not exist; otherwise one link
        ' per file in that folder and all its subfolders.
        If System.IO.Directory.Exists(Me.CurrentProfile.ResolvedExternalFilesFolder) Then
            CollectFiles(Me.CurrentProfile.ResolvedExternalFilesFolder, result, repository)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Depth-first: each folder's files come before its subfolders' files, in the order that
    ''' Directory.GetFiles and GetDirectories return them. Errors from those calls are not caught
    ''' here.
    ''' </summary>
    Private Sub CollectFiles(ByVal folder As String, ByVal links As EntryCollection, ByVal repository As CommentRepository)
        Dim files(), folders() As String

        files = System.IO.Directory.GetFiles(folder)
        For Each s As String In files
            AddFileLink(s, links, repository)
        Next

        folders = System.IO.Directory.GetDirectories(folder)
        For Each s As String In folders
            CollectFiles(s, links, repository)
        Next
    End Sub

    Private Sub AddFileLink(ByVal filePath As String, ByVal links As EntryCollection, ByVal repository As CommentRepository)
        ' The cref is ^ plus the path relative to the external-files folder, the same ^ prefix
        ' used for group-project links.
        Dim classLink As New DocReference(repository)
        With classLink
            .CrefName = "^" & GetRelativePath(filePath)
        End With
        links.Add(classLink)
    End Sub

    ''' <summary>
    ''' Uses Uri.MakeRelativeUri from the folder to the file. The appended backslash makes the base
    ''' a folder; without it the folder's own name would appear in the result. For example, folder
    ''' C:\ext and file C:\ext\img\a b.png give img/a b.png after unescaping, with forward slashes.
    ''' If either Uri cannot be built, the absolute file path is returned.
    ''' </summary>
    Private Function GetRelativePath(ByVal filePath As String) As String
        Dim result As String = String.Empty
        Try
            Dim baseOutputPath As String = Me.CurrentProfile.ResolvedExternalFilesFolder
            Dim uri1 = New Uri(filePath)
            baseOutputPath = baseOutputPath & "\"
            Dim uri2 = New Uri(baseOutputPath)

            result = uri2.MakeRelativeUri(uri1).ToString
            ' MakeRelativeUri escapes characters such as spaces, for example %20; unescaping
            ' restores them in the link text.
            result = Uri.UnescapeDataString(result)

        Catch
            result = filePath
        End Try
        Return result
    End Function
#End Region

#Region " SPLIT GENERATION PROCESS "
    ''' <summary>
    ''' Writes one file per artifact for a single project. In solution mode it first writes the
    ''' solution project and contents files, named Solution+ plus each extension. It then writes the
    ''' project, contents and index files named after the project folder, then each processed topic
    ''' of _topics, and finally runs the post-build batch. Any reported error aborts and returns at
    ''' once, so the batch runs only after the index was written without error.
    ''' </summary>
    Private Sub GenerateSplitOutput(ByVal repository As CommentRepository, ByVal isSolutionBuild As Boolean)
        Dim fileExt As String

        'in GP mode generate solution project 
        If isSolutionBuild = True Then
            'generate project file
            HelpSettings.ProgressDialog.SetStatus("solution's project file...")
            fileExt = Template.GetValue("PROJECT-EXT", False)
            ' Fixed base name for the solution-level files; each template extension is appended to
            ' it.
            Dim projectFileName As String = "Solution+"
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectFileName & fileExt, Template.GetValue("vbdoc-group-project-body", False))

            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            'generate contents
            HelpSettings.ProgressDialog.SetStatus("solution's contents...")
            fileExt = Template.GetValue("CONTENTS-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectFileName & fileExt, Template.GetValue("vbdoc-group-contents-body", False))

            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If
        End If

        'generate project file
        HelpSettings.ProgressDialog.SetStatus("project file...")
        fileExt = Template.GetValue("PROJECT-EXT", False)
        Dim projectName As String = DteProjectHelper.GetFolderName(Me.CurrentProject.Name)
        ' PROJECT-NAME is set before vbdoc-project-body is fetched from the template, so the body
        ' is produced after this project's name is in place.
        Template.SetValue("PROJECT-NAME", projectName)
        Template.SetValue("PROJECT-NAME-SAFE", GetSafeName(projectName))
        WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-project-body", False))

        If FileSaver._errorReported = False Then
            'generate contents
            HelpSettings.ProgressDialog.SetStatus("contents...")
            fileExt = Template.GetValue("CONTENTS-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-contents-body", False))
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            'generate index
            HelpSettings.ProgressDialog.SetStatus("index...")
            fileExt = Template.GetValue("INDEX-EXT", False)
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-index-body", False))
            If FileSaver._errorReported = False Then
                Dim memberFileExt As String = Template.GetValue("MEMBER-EXT", False)

                'generate member topics
                If (_topics Is Nothing = False) AndAlso (_topics.Count > 0) Then
                    Dim windowCloser As New DocumentWindowCloser
                    ' The error flag is checked before each topic, so a failed topic write stops
                    ' the loop at the next topic.
                    For Each topic As Topic2 In _topics
                        If FileSaver._errorReported = True Then
                            Abort()
                            Exit Sub
                        End If

                        If topic.IsProcessed = True Then
                            HelpSettings.ProgressDialog.SetStatus(topic.Title)
                            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & topic.EncodedLink & memberFileExt, topic.Render(repository, Template))
                        End If

                        ' Windows are closed for every topic, whether it was written or not.
                        windowCloser.CloseWhenFlagged(topic, Me.CurrentProject)
                    Next 'group member topic
                End If

                'generate external programs
                HelpSettings.ProgressDialog.SetStatus("external programs...")
                ShellHelper.RunBatchFile(Template.GetValue("vbdoc-exec-after", False), CurrentProfile.ResolvedOutputPath)

                HelpSettings.ProgressDialog.SetStatus("Done")
            Else
                Abort()
                Exit Sub
            End If
        Else
            Abort()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds one file that holds the project body, contents, all topics and the index, in that
    ''' order; the first part is written and every later part is appended. The file's extension is
    ''' MEMBER-EXT unless solution mode replaced it with PROJECT-EXT, and the Solution+ file uses
    ''' the same extension.
    ''' </summary>
    Private Sub GenerateSingleOutput(ByVal repository As CommentRepository, ByVal isSolutionBuild As Boolean)
        Dim fileExt As String = Template.GetValue("MEMBER-EXT", False)

        'in GP mode generate solution project 
        If isSolutionBuild = True Then
            'generate project file
            HelpSettings.ProgressDialog.SetStatus("solution's project file...")
            fileExt = Template.GetValue("PROJECT-EXT", False)
            Dim projectFileName As String = "Solution+"
            WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectFileName & fileExt, Template.GetValue("vbdoc-group-project-body", False))

            If FileSaver._errorReported = False Then
                'generate contents
                HelpSettings.ProgressDialog.SetStatus("solution's contents...")
                AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectFileName & fileExt, Template.GetValue("vbdoc-group-contents-body", False))

                If FileSaver._errorReported = True Then
                    Abort()
                    Exit Sub
                End If
            Else
                Abort()
                Exit Sub
            End If
        End If

        'generate project file
        HelpSettings.ProgressDialog.SetStatus("project file...")
        Dim projectName As String = DteProjectHelper.GetFolderName(Me.CurrentProject.Name)
        Template.SetValue("PROJECT-NAME", projectName)
        Template.SetValue("PROJECT-NAME-SAFE", GetSafeName(projectName))
        WriteOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-project-body", False))

        If FileSaver._errorReported = False Then
            'generate contents
            HelpSettings.ProgressDialog.SetStatus("contents...")
            ' The TOC lists are rebound immediately before the contents body is appended.
            BuildLinkLists(repository)
            AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-contents-body", False))
            If FileSaver._errorReported = True Then
                Abort()
                Exit Sub
            End If

            'generate custom topics
            Dim classCustomTopicsFlat As TopicCollection = _topics.Flatten()

            ' The per-kind collections are replaced before classification, so the walk below sees
            ' only this project's topics.
            _methodTopics = New TopicCollection
            _eventTopics = New TopicCollection
            _fieldTopics = New TopicCollection
            _variableTopics = New TopicCollection
            _formTopics = New TopicCollection
            _classTopics = New TopicCollection
            _moduleTopics = New TopicCollection
            _delegateTopics = New TopicCollection
            _interfaceTopics = New TopicCollection
            _enumTopics = New TopicCollection
            _propertyTopics = New TopicCollection
            _structureTopics = New TopicCollection
            _namespaceTopics = New TopicCollection

            If classCustomTopicsFlat Is Nothing = False Then

                For Each topic As Topic2 In classCustomTopicsFlat

                    If topic.HasCodeModel = True Then
                        Dim typeSelect As CodeMember2 = topic.CodeModel

                        Select Case True
                            Case TypeOf typeSelect Is MethodMember, TypeOf typeSelect Is MethodDocumentation
                                _methodTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is DelegateMember
                                _delegateTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is PropertyDocumenter
                                _propertyTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is EnumDocElement
                                _enumTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is InterfaceElement
                                _interfaceTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is EventMember
                                _eventTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is VariableElement
                                _variableTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is FieldDocElement
                                _fieldTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is StructureDocElement
                                _structureTopics.AddTopic(topic)
                            Case TypeOf typeSelect Is ClassElement
                                Dim itemWithParent As ClassElement = CType(typeSelect, ClassElement)
                                If itemWithParent.ElementKind = vsCMElement.vsCMElementModule Then
                                    _moduleTopics.AddTopic(topic)
                                Else
                                    ' Same classification as in CompileSolution, with the test
                                    ' written inverted: a class goes to the forms collection only
                                    ' when it is a Windows Forms class and showFormsSeparate is
                                    ' set.
                                    If itemWithParent.IsWinFormClass = False Or CurrentProfile.showFormsSeparate = False Then
                                        _classTopics.AddTopic(topic)
                                    Else
                                        _formTopics.AddTopic(topic)
                                    End If
                                End If
                            Case TypeOf typeSelect Is NamespaceDocElement
                                _namespaceTopics.AddTopic(topic)
                        End Select
                    End If
                Next 'custom topic

            End If

            'create custom topic's index files, this must be started after all normal elements are collected
            'dictionary must be reset...
            For Each topic As Topic2 In repository._customTopics
                ' The walk starts at each custom topic at level 0, after the collections above are
                ' filled.
                topic.Level = 0
                AppendMemberTopicTree(topic, projectName, fileExt, repository)
            Next

            '---------------------------------------
            'PREPARE INDEXES        
            If Not FileSaver._errorReported = False Then
                ' Reached when an error was reported: Not applies to the whole comparison, so the
                ' test means _errorReported is True.
                Abort()
                Exit Sub
            End If

            HelpSettings.ProgressDialog.SetStatus("index...")
            ' Index links are rebuilt from _topics, and the index body is appended to the end of
            ' the single file.
            Template.SetObjectValue("INDEX-LINK-LIST", BuildIndexLinks(_topics, repository))
            AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, Template.GetValue("vbdoc-index-body", False))
            If Not FileSaver._errorReported = False Then
                Abort()
                Exit Sub
            End If

            HelpSettings.ProgressDialog.SetStatus("external programs...")
            ShellHelper.RunBatchFile(Template.GetValue("vbdoc-exec-after", False), CurrentProfile.ResolvedOutputPath)
            HelpSettings.ProgressDialog.SetStatus("Done")
        Else
            Abort()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Single-file counterpart of AppendTopicTree that appends rendered topic bodies. Unlike that
    ''' walk it has no IsProcessed filter, and placeholders are expanded through
    ''' repository.GetMatchingTopics instead of the namespace collection. Child order and the
    ''' matching of ParentFullName against Title are the same.
    ''' </summary>
    Private Sub AppendMemberTopicTree(ByVal topic As Topic2, ByVal projectName As String, ByVal fileExt As String, ByVal repository As CommentRepository)
        If FileSaver._errorReported = True Then
            Abort()
            Exit Sub
        End If

        If topic.IsNamespacePlaceholder = False Then
            AppendMemberTopic(topic, projectName, fileExt, repository)
            ' Code-bound topics draw their children from the per-kind collections; other topics
            ' recurse into their own Topics.
            If topic.HasCodeModel = True Then
                Dim autoLinkID As String = topic.Title
                Select Case True
                    Case TypeOf topic.CodeModel Is ClassElement, TypeOf topic.CodeModel Is InterfaceElement, TypeOf topic.CodeModel Is StructureDocElement, TypeOf topic.CodeModel Is DelegateMember
                        ' Constructors are walked first; the second pass over _methodTopics below
                        ' takes the remaining methods.
                        For Each childTopic As Topic2 In _methodTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                If TypeOf childTopic.CodeModel Is MethodMember Then
                                    Dim itemWithParent As MethodMember = CType(childTopic.CodeModel, MethodMember)
                                    If itemWithParent.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                                        childTopic.Level = topic.Level + 1
                                        AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                                    End If
                                End If
                            End If
                        Next
                        For Each childTopic As Topic2 In _propertyTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _methodTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                If TypeOf childTopic.CodeModel Is MethodMember Then
                                    Dim itemWithParent As MethodMember = CType(childTopic.CodeModel, MethodMember)
                                    If itemWithParent.FunctionKind <> vsCMFunction.vsCMFunctionConstructor Then
                                        childTopic.Level = topic.Level + 1
                                        AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                                    End If
                                Else
                                    childTopic.Level = topic.Level + 1
                                    AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                                End If
                            End If
                        Next
                        For Each childTopic As Topic2 In _eventTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _classTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _formTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _interfaceTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _structureTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _delegateTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _enumTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _variableTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _fieldTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                    ' Namespaces collect only type-level children, never members.
                    Case TypeOf topic.CodeModel Is NamespaceDocElement
                        For Each childTopic As Topic2 In _classTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _formTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _interfaceTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _moduleTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _structureTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _delegateTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                        For Each childTopic As Topic2 In _enumTopics
                            If childTopic.CodeModel.ParentFullName.Equals(autoLinkID) = True Then
                                childTopic.Level = topic.Level + 1
                                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                            End If
                        Next
                End Select
            Else
                For Each childTopic As Topic2 In topic.Topics
                    childTopic.Level = topic.Level + 1
                    AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
                Next
            End If
        Else
            'this is just a split point
            For Each childTopic As Topic2 In repository.GetMatchingTopics(topic)
                ' Matched topics are written at the placeholder's level, because the placeholder
                ' adds no entry of its own.
                childTopic.Level = topic.Level
                AppendMemberTopicTree(childTopic, projectName, fileExt, repository)
            Next
        End If
    End Sub

    Private Sub AppendMemberTopic(ByVal topic As Topic2, ByVal projectName As String, ByVal fileExt As String, ByVal repository As CommentRepository)
        ' Renders the topic with the repository and template and appends the result to the single
        ' output file. Windows flagged for the topic are closed only when the append reported no
        ' error; otherwise the run aborts.
        Dim windowCloser As New DocumentWindowCloser
        HelpSettings.ProgressDialog.SetStatus(topic.Title)
        AppendOutputFile(Me.CurrentProfile.ResolvedOutputPath & "\" & projectName & fileExt, topic.Render(repository, Template))

        If FileSaver._errorReported = False Then
            windowCloser.CloseWhenFlagged(topic, Me.CurrentProject)
        Else
            Abort()
            Exit Sub
        End If
    End Sub
#End Region

#Region " FINISHING OF GENERATION "
    Private Sub Abort()
        ' Clears the include cache and drops the template, current profile and preferences.
        ' Callers return immediately afterwards, because Template and CurrentProfile are Nothing
        ' from then on.
        DocumentIncluder.ResetCache()
        Me._template = Nothing
        Me.CurrentProfile = Nothing
        Me._preferences = Nothing
    End Sub
#End Region

#Region " ADDING OF AN ASSEMBLY DESCRIPTION "
    Friend Sub WriteXmlDocumentation(ByVal project As EnvDTE.Project, ByVal repository As CommentRepository)
        ' Writes an XML documentation file in doc/assembly/members layout for all repository
        ' items. The header is written first, each item's GenerateXMLdoc output is appended, and
        ' then the closing tags. Any failure while working out the file name ends the method
        ' silently, before anything is written.
        Dim assemblyName As String = String.Empty

        Dim fileName As String
        Dim commentFileProject As Boolean
        Dim lastBackslash As Int32

        Try
            'WRITE XML FILE TO THE SOLUTION (PROJECT) DIRECTORY

            fileName = project.FullName
            commentFileProject = False
            ' A solution folder has no assembly, so its file goes into the solution's folder,
            ' named after the folder name, and the assembly name element stays empty.
            If DteProjectHelper.IsSolutionFolder(project) = True Then
                commentFileProject = True
                Dim projectName As String
                Dim solutionDir As String
                Try
                    projectName = DteProjectHelper.GetFolderName(fileName)
                    solutionDir = System.IO.Path.GetDirectoryName(DteProjectHelper.GetSolutionPath(project.DTE.Solution))
                    If solutionDir.EndsWith("\") = False Then
                        solutionDir = solutionDir & "\"
                    End If
                    fileName = solutionDir & projectName & ".xml"
                Catch
                    Exit Sub
                End Try
            End If
            If commentFileProject = False Then
                ' For a project, the file sits in the project file's folder and takes the
                ' AssemblyName property as its name. For example, C:\src\App\App.vbproj with
                ' AssemblyName Shop.Core gives C:\src\App\Shop.Core.xml.
                lastBackslash = InStrRev(fileName, IO.Path.DirectorySeparatorChar)
                If lastBackslash <> 0 Then fileName = Left(fileName, lastBackslash)

                assemblyName = CStr(project.Properties.Item("AssemblyName").Value)
                fileName = fileName & assemblyName & ".xml"
            End If
        Catch
            Exit Sub
        End Try

        'generate xml header and footer
        Dim sbXmlPart As New System.Text.StringBuilder("<?xml version=""1.0""?>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("<!--")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("Generated by VSdocman, see http://www.docvendor.example")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("-->")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("<doc>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("  <assembly>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("    <name>")
        sbXmlPart.Append(assemblyName)
        sbXmlPart.Append("</name>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("  </assembly>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("  <members>")
        sbXmlPart.Append(vbCr)

        FileSaver.WriteFile(fileName, sbXmlPart.ToString, False)

        Dim windowCloser As New DocumentWindowCloser
        ' AutoRefresh is turned off around each item's append, and the item's windows are closed
        ' afterwards. An item whose XML generation or append throws adds nothing; see
        ' AppendXmlDoc.
        For Each member As CodeMember2 In repository.AllItems
            HelpSettings.AutoRefresh = False
            AppendXmlDoc(member, fileName)
            HelpSettings.AutoRefresh = True
            windowCloser.CloseItemWindows(member.ContainingItem, Me.CurrentProject)
        Next

        ' The builder is emptied and reused for the closing tags, which are appended after the
        ' last member.
        sbXmlPart.Remove(0, sbXmlPart.Length)
        sbXmlPart.Append("  </members>")
        sbXmlPart.Append(vbCr)
        sbXmlPart.Append("</doc>")
        sbXmlPart.Append(vbCr)

        FileSaver.AppendToFile(fileName, sbXmlPart.ToString, False)
    End Sub

    Private Sub AppendXmlDoc(ByVal member As CodeMember2, ByVal fileName As String)
        Try
            ' Any exception is swallowed, so one failing item cannot stop the file; that item
            ' simply contributes nothing.
            FileSaver.AppendToFile(fileName, member.GenerateXMLdoc(), False)
        Catch
            Exit Sub
        End Try
    End Sub
#End Region

#Region " ANALYSES "
    Private Function BuildIndex(ByVal repository As CommentRepository) As TopicCollection
        Dim indexTopics As New TopicCollection

        ' Creates one topic per repository item, skipping enum items and keying each by
        ' UniqueCrefId. On a duplicate id the first item wins, so later items with the same id get
        ' no topic of their own.
        For Each newItem As CodeMember2 In repository.AllItems
            If newItem.IsEnumItem = False Then
                Dim crefId As String = newItem.UniqueCrefId
                If indexTopics.ContainsKey(crefId) = False Then
                    indexTopics.AddTopic(New Topic2(newItem), crefId)
                End If
            End If
        Next

        ' Merged custom topics are added after the code topics, so the collection mixes both
        ' kinds.
        indexTopics.AddRange(repository._mergedTopics)
        Return indexTopics 'this is not real flat, custome topics are included
    End Function

    Private Sub BuildLinkLists(ByVal repository As CommentRepository)
        Dim classLinksObjects As EntryCollection
        Dim classLinksEnums As EntryCollection
        Dim classLinksDelegates As EntryCollection
        Dim classLinksFunctions As EntryCollection
        Dim classLinksInterfaces As EntryCollection
        Dim classLinksProperties As EntryCollection
        Dim classLinksAttachedProperties As EntryCollection
        Dim classLinksEvents As EntryCollection
        Dim classLinksFields As EntryCollection
        Dim classLinksConstants As EntryCollection
        Dim classLinksStructures As EntryCollection
        Dim classLinksForms As EntryCollection
        Dim classLinksModules As EntryCollection

        ' Each call binds fresh, empty collections to the link-list variables, replacing whatever
        ' a previous call bound.
        classLinksModules = New EntryCollection
        classLinksForms = New EntryCollection
        classLinksEvents = New EntryCollection
        classLinksFunctions = New EntryCollection
        classLinksDelegates = New EntryCollection
        classLinksObjects = New EntryCollection
        classLinksStructures = New EntryCollection
        classLinksInterfaces = New EntryCollection
        classLinksProperties = New EntryCollection
        classLinksAttachedProperties = New EntryCollection
        classLinksEnums = New EntryCollection
        classLinksFields = New EntryCollection
        classLinksConstants = New EntryCollection

        Template.SetObjectValue("FORMS-LINK-LIST", classLinksForms)
        Template.SetObjectValue("OBJECTS-LINK-LIST", classLinksObjects)
        Template.SetObjectValue("ENUMS-LINK-LIST", classLinksEnums)
        Template.SetObjectValue("METHODS-LINK-LIST", classLinksFunctions)
        Template.SetObjectValue("EXTENSION-METHODS-LINK-LIST", New EntryCollection)
        Template.SetObjectValue("DELEGATES-LINK-LIST", classLinksDelegates)
        Template.SetObjectValue("PROPS-LINK-LIST", classLinksProperties)
        Template.SetObjectValue("ATTACHED-PROPS-LINK-LIST", classLinksAttachedProperties)
        Template.SetObjectValue("EVENTS-LINK-LIST", classLinksEvents)
        Template.SetObjectValue("VARS-LINK-LIST", classLinksFields)
        Template.SetObjectValue("FIELDS-LINK-LIST", New EntryCollection)
        Template.SetObjectValue("CONSTANTS-LINK-LIST", classLinksConstants)
        Template.SetObjectValue("INTERFACES-LINK-LIST", classLinksInterfaces)
        Template.SetObjectValue("STRUCTURES-LINK-LIST", classLinksStructures)
        Template.SetObjectValue("CONSTRUCTORS-LINK-LIST", New EntryCollection)
        Template.SetObjectValue("STDMODULES-LINK-LIST", classLinksModules)
        Template.SetObjectValue("OVERLOAD-LINK-LIST", New EntryCollection)
        Template.SetObjectValue("NAMESPACES-LINK-LIST", New EntryCollection)

        'set custom topics link list
        Template.SetObjectValue("CUSTOM-TOPICS-LINK-LIST", Topic2.CreateReferences(repository._customTopics, repository))

        'set namespace item for each member of each namespace
        For Each topic As Topic2 In repository._mergedTopics
            If topic.IsNamespacePlaceholder = True Then
                For Each item As NamespaceDocElement In repository._namespaces
                    If topic.CheckNamespacePath(item.FullName) = True Then
                        If topic.Parent Is Nothing = False Then
                            item.ParentCrefLink = topic.Parent.Id
                        Else
                            item.ParentCrefLink = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Private Function CreateTopicLink(ByVal topic As Topic2, ByVal repository As CommentRepository) As DocReference
        ' Namespaces are labelled with their full name and other code members with their short
        ' name; custom topics keep the label the DocReference constructor gave them.
        Dim classNewLink As New DocReference(topic, repository, Nothing)
        If topic.HasCodeModel = True Then
            If TypeOf topic.CodeModel Is NamespaceDocElement Then
                classNewLink.Label = topic.CodeModel.FullName
            Else
                classNewLink.Label = topic.CodeModel.Name
            End If
        End If

        Return classNewLink
    End Function

    ''' <summary>
    ''' Builds the index entries from topics, read by 1-based position. Each code topic's label gets
    ''' a kind suffix from the template, overloads also get a parameter list, and members flagged as
    ''' ambiguous also get their parent name in braces. Custom topics are added with their plain
    ''' link.
    ''' </summary>
    Private Function BuildIndexLinks(ByVal topics As TopicCollection, ByVal repository As CommentRepository) As EntryCollection
        Dim result As New EntryCollection
        Dim windowCloser As New DocumentWindowCloser

        For index As Int32 = 1 To topics.Count
            Dim classLink As DocReference
            Dim topic As Topic2 = topics(index)
            classLink = CreateTopicLink(topic, repository)

            If topic.HasCodeModel = True Then
                Dim indexerObject As CodeMember2 = topic.CodeModel
                Select Case True
                    Case TypeOf indexerObject Is ClassElement
                        Dim cIndItem As ClassElement = CType(indexerObject, ClassElement)

                        ' Only true classes get the class suffix; any other ClassElement kind,
                        ' such as a module, gets the module suffix.
                        If cIndItem.ElementKind = vsCMElement.vsCMElementClass Then
                            classLink.Label = classLink.Label & " " & Template.GetClassTypeName()
                        Else
                            classLink.Label = classLink.Label & " " & Template.GetModuleTypeName()
                        End If

                    Case TypeOf indexerObject Is EventMember
                        classLink.Label = classLink.Label & " " & Template.GetEventTypeName()
                    Case TypeOf indexerObject Is PropertyDocumenter
                        Dim cIndItem As PropertyDocumenter = CType(indexerObject, PropertyDocumenter)

                        ' The parameter list is added only when another property shares the full
                        ' name, so a property with no overloads keeps a short label.
                        If IsOverloaded(cIndItem) = True Then
                            classLink.Label = classLink.Label & " " & cIndItem.GetParamList()
                        End If

                        classLink.Label = classLink.Label & " " & Template.GetPropertyTypeName()
                    Case TypeOf indexerObject Is VariableElement
                        classLink.Label = classLink.Label & " " & Template.GetVariableTypeName()
                    Case TypeOf indexerObject Is FieldDocElement
                        ' Enumeration fields are left out of the index. If the normalized parent
                        ' name is found in repository._enumerations, the link is dropped; if the
                        ' lookup throws, the field is listed as a constant.
                        Try
                            Dim searchObject As Object = repository._enumerations(TopicNameResolver.NormalizeElementName( _
                                  indexerObject.ParentFullName, _
                                  indexerObject.IsVisualBasic))
                            classLink = Nothing
                        Catch
                            classLink.Label = classLink.Label & " " & Template.GetConstantTypeName()
                        End Try
                    Case TypeOf indexerObject Is MethodDocumentation
                        Dim cIndItem As MethodDocumentation = CType(indexerObject, MethodDocumentation)

                        If IsOverloaded(cIndItem) = True Then
                            classLink.Label = classLink.Label & " " & cIndItem.GetParamList()
                        End If

                        classLink.Label = classLink.Label & " " & Template.GetMethodTypeName()
                    Case TypeOf indexerObject Is MethodMember
                        Dim cIndItem As MethodMember = CType(indexerObject, MethodMember)
                        ' Operators, constructors and other methods use the short parameter list,
                        ' and only when overloaded; each then gets its own kind suffix.
                        If cIndItem.FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                            If IsOverloaded(cIndItem) = True Then
                                classLink.Label = classLink.Label & " " & cIndItem.GetParamListShort()
                            End If

                            classLink.Label = classLink.Label & " " & Template.GetOperatorTypeName()
                        ElseIf cIndItem.FunctionKind = vsCMFunction.vsCMFunctionConstructor Then
                            ' Constructors are labelled with their type's short name. For example,
                            ' parent Shop.Orders.Cart gives Cart, and a parent with no dot is used
                            ' whole, because InStrRev then returns 0 and Mid starts at 1.
                            Dim parentName As String = cIndItem.ParentFullName
                            Dim lastDot As Int32 = InStrRev(parentName, ".")
                            parentName = Mid(parentName, lastDot + 1)
                            classLink.Label = parentName
                            If IsOverloaded(cIndItem) = True Then
                                classLink.Label = classLink.Label & " " & cIndItem.GetParamListShort()
                            End If

                            classLink.Label = classLink.Label & " " & Template.GetConstructorTypeName()
                        Else
                            If IsOverloaded(cIndItem) = True Then
                                classLink.Label = classLink.Label & " " & cIndItem.GetParamListShort()
                            End If

                            classLink.Label = classLink.Label & " " & Template.GetMethodTypeName()
                        End If
                    Case TypeOf indexerObject Is DelegateMember
                        classLink.Label = classLink.Label & " " & Template.GetDelegateTypeName()
                    Case TypeOf indexerObject Is EnumDocElement
                        classLink.Label = classLink.Label & " " & Template.GetEnumerationTypeName()
                    Case TypeOf indexerObject Is InterfaceElement
                        classLink.Label = classLink.Label & " " & Template.GetInterfaceTypeName()
                    Case TypeOf indexerObject Is StructureDocElement
                        classLink.Label = classLink.Label & " " & Template.GetStructureTypeName()
                    Case TypeOf indexerObject Is NamespaceDocElement
                        classLink.Label = classLink.Label & " " & Template.GetNamespaceTypeName()
                End Select

                ' For example, a flagged member of Shop.Cart gets " {Shop.Cart}" appended. A
                ' failure while reading the parent name leaves the label unchanged.
                If indexerObject.HasAmbiguousName = True Then
                    Try
                        classLink.Label = classLink.Label & " " & "{" & indexerObject.ParentFullName & "}"
                    Catch
                    End Try
                End If

                windowCloser.CloseItemWindows(indexerObject.ContainingItem, Me.CurrentProject)
            End If

            ' Dropped enum fields leave classLink Nothing and are not added.
            If Not classLink Is Nothing Then result.Add(classLink)
        Next

        Return result
    End Function
#End Region

#Region " GET INHERITED COMMENTS IF NOT EXISTING "
    Private Sub InheritMissingComments(ByVal repository As CommentRepository)
        ' For each item whose comment lines are Nothing, or that reports no comment, takes the
        ' comment from GetInheritedComment. Its lines and format are copied only when it has at
        ' least one line. AutoRefresh is off for the whole loop, and each item's windows are
        ' closed after the item is handled.
        HelpSettings.AutoRefresh = False
        Dim windowCloser As New DocumentWindowCloser

        For Each item As CodeMember2 In repository.AllItems
            If item.CommentLines Is Nothing = True Or item.HasComment = False Then
                Dim inheritedComment As CommentInfo = item.GetInheritedComment()
                If Not inheritedComment.XmlComment Is Nothing Then
                    If inheritedComment.XmlComment.Count > 0 Then
                        item.CommentLines = inheritedComment.XmlComment
                        item.CommentFormat = inheritedComment.Format
                    End If
                End If
            End If
            windowCloser.CloseItemWindows(item.ContainingItem, Me.CurrentProject)
        Next

        HelpSettings.AutoRefresh = True
    End Sub
#End Region

#Region " GET LIST OF FUNCTIONS PER OVERLOADED SET "
    ''' <summary>
    ''' True when another entry in the member's repository list of the same kind shares its full
    ''' name; identity, not equality, excludes the member itself. Methods are checked against
    ''' _methods, properties against _properties, and MethodDocumentation against _declares. Other
    ''' kinds, or any exception, give False. For example, two Save methods of Shop.Cart both have
    ''' the full name Shop.Cart.Save, so each counts as overloaded.
    ''' </summary>
    Private Function IsOverloaded(ByVal member As CodeMember2) As Boolean
        Dim result As Boolean
        Try
            result = False
            Dim memberRepository As CommentRepository = member.Repository

            Select Case True
                Case TypeOf member Is MethodMember
                    For Each item As CodeMember2 In memberRepository._methods
                        If (item.FullName.Equals(member.FullName) = True And (item Is member) = False) Then
                            result = True
                            Exit For
                        End If
                    Next
                Case TypeOf member Is PropertyDocumenter
                    For Each item As CodeMember2 In memberRepository._properties
                        If (item.FullName.Equals(member.FullName) = True And (item Is member) = False) Then
                            result = True
                            Exit For
                        End If
                    Next
                Case TypeOf member Is MethodDocumentation
                    For Each item As CodeMember2 In memberRepository._declares
                        If (item.FullName.Equals(member.FullName) = True And (item Is member) = False) Then
                            result = True
                            Exit For
                        End If
                    Next
            End Select
        Catch
        End Try
        Return result
    End Function
#End Region
End Class
