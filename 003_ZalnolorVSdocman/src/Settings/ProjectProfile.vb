' Holds the per-project documentation settings and turns stored paths and file lists into values
' the generator can use. Every setting property reads and writes the base profile's string-keyed
' store under its own name. Attributes on each setting place it in one of the groups declared on
' the class, and each group's second argument names its parent group. The Project property drives
' the cached project, solution and tool directories that ResolvePath substitutes for the
' $(ProjectDir), $(SolutionDir) and $(VSdocmanDir) tokens. RefreshExcludedCodeFiles and
' ApplyExcludedCodeFiles convert between comCodeFiles, a collection of project items, and
' ExcludedCodeFiles, a list of relative path strings, using SelectedCodeFiles as the pool of
' candidate items.
Imports Zalnolor.VSdocman.Settings
Imports System
Imports System.Configuration
Imports System.ComponentModel
Imports EnvDTE

Namespace Settings
''' <summary>
''' Project settings class.
''' </summary>
<SettingsGroupInfo("All Available Settings", Nothing, 100)> _
<SettingsGroupInfo("Files to Include", "What to Compile", 300, Nothing, True)> _
<SettingsGroupInfo("Miscellanous", "All Available Settings", 300)> _
<SettingsGroupInfo("Languages to be Included in the Syntax Section", "Output", 400, Nothing, True)> _
<SettingsGroupInfo("Members Types", "What to Compile", 200, Nothing, True)> _
<SettingsGroupInfo("Platforms and Versions", "Output", 500, Nothing, False)> _
<SettingsGroupInfo("Members Accessibility", "What to Compile", 100, Nothing, True)> _
<SettingsGroupInfo("What to Compile", "All Available Settings", 100)> _
<SettingsGroupInfo("Output", "All Available Settings", 200)> _
Friend Class ProjectProfile
    Inherits Profile
    ''' <summary>
    ''' Only a file name; the default templatePath built in SetDefaultValues spells out the same
    ''' name under the Templates folder of HelpSettings.CurrentDocPath.
    ''' </summary>
    Friend Const DefaultTemplateFileName As String = "html_msdn10_lightweight.vbdt"
    ''' <summary>
    ''' Marker entry in ExcludedCodeFiles: when it is present, ApplyExcludedCodeFiles reads the rest
    ''' of the list as files to leave out rather than files to include, and removes the marker
    ''' before matching paths.
    ''' </summary>
    Public Const OtherFilesMarker As String = "++++"

    ''' <summary>
    ''' Assign through the Project property rather than this field, because the property setter is
    ''' what recomputes the cached directories.
    ''' </summary>
    Private _prj As EnvDTE.Project = Nothing
    ''' <summary>
    ''' Pool of candidate project items that the two ExcludedCodeFiles methods match paths against;
    ''' it is filled from all project items when it is Nothing. It lives outside the settings store,
    ''' so only CopyTo carries it to another profile.
    ''' </summary>
    Private _selectedCodeFiles As ProjectItemCollection = Nothing
    ''' <summary>
    ''' Cached roots, each ending in a backslash once resolved, or holding its own unreplaced token
    ''' when there is no project. Nothing means not yet computed, and the matching protected getters
    ''' then call UpdateDirectories.
    ''' </summary>
    Private _vsdocmanDir, _projectDir, _solutionDir As String
    ''' <summary>
    ''' Shared by all instances: the Properties getter fills it from the base on first use by an
    ''' exact ProjectProfile, and the parameterless constructor passes it to the base so later
    ''' instances get the same collection.
    ''' </summary>
    Private Shared properties_ As System.Configuration.SettingsPropertyCollection = Nothing


#Region "Project Settings"

    ''' <summary>
    ''' Like every setting below, the getter and setter use the base indexer with a string key that
    ''' matches the property name. The key, not the property name, identifies the stored value, so
    ''' renaming one without the other disconnects them. Being a reference type, this value is
    ''' cloned in CopyTo and compared by its XML text in Equals.
    ''' </summary>
    <SettingsGroup("What to Compile", 400)> _
    <UserScopedSetting()> _
    <SettingsDescription("Regex filters")> _
    Public Property regexFilters() As FilterCollection
        Get
            Return CType(Me("regexFilters"), FilterCollection)
        End Get
        Set(ByVal value As FilterCollection)
            Me("regexFilters") = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean settings convert the stored object with CBool, so a stored Nothing reads as False
    ''' instead of raising an error.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsDescription("Whether to Compile also Non-commented Members")> _
    <SettingsGroup("What to Compile", 10)> _
    Public Property comNonCommented() As Boolean
        Get
            Return CBool(Me("comNonCommented"))
        End Get
        Set(ByVal value As Boolean)
            Me("comNonCommented") = value
        End Set
    End Property

    ''' <summary>
    ''' SetDefaultValues turns on Public, Protected and Protected Friend members and turns off
    ''' Private and Friend members.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsGroup("Members Accessibility", 10)> _
    Public Property comPublic() As Boolean
        Get
            Return CBool(Me("comPublic"))
        End Get
        Set(ByVal value As Boolean)
            Me("comPublic") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Accessibility", 20)> _
    Public Property comPrivate() As Boolean
        Get
            Return CBool(Me("comPrivate"))
        End Get
        Set(ByVal value As Boolean)
            Me("comPrivate") = value
        End Set
    End Property

    <SettingsGroup("Members Accessibility", 30)> _
    <UserScopedSetting()> _
    Public Property comFriend() As Boolean
        Get
            Return CBool(Me("comFriend"))
        End Get
        Set(ByVal value As Boolean)
            Me("comFriend") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Accessibility", 40)> _
    Public Property comProtected() As Boolean
        Get
            Return CBool(Me("comProtected"))
        End Get
        Set(ByVal value As Boolean)
            Me("comProtected") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Accessibility", 50)> _
    Public Property comProtectedFriend() As Boolean
        Get
            Return CBool(Me("comProtectedFriend"))
        End Get
        Set(ByVal value As Boolean)
            Me("comProtectedFriend") = value
        End Set
    End Property

    ''' <summary>
    ''' Every flag in the Members Types group defaults to True in SetDefaultValues.
    ''' </summary>
    <SettingsGroup("Members Types", 10)> _
    <UserScopedSetting()> _
    Public Property comConstant() As Boolean
        Get
            Return CBool(Me("comConstant"))
        End Get
        Set(ByVal value As Boolean)
            Me("comConstant") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 20)> _
    Public Property comEvent() As Boolean
        Get
            Return CBool(Me("comEvent"))
        End Get
        Set(ByVal value As Boolean)
            Me("comEvent") = value
        End Set
    End Property

    <SettingsGroup("Members Types", 30)> _
    <UserScopedSetting()> _
    Public Property comMethod() As Boolean
        Get
            Return CBool(Me("comMethod"))
        End Get
        Set(ByVal value As Boolean)
            Me("comMethod") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 40)> _
    Public Property comStdModule() As Boolean
        Get
            Return CBool(Me("comStdModule"))
        End Get
        Set(ByVal value As Boolean)
            Me("comStdModule") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 50)> _
    Public Property comObject() As Boolean
        Get
            Return CBool(Me("comObject"))
        End Get
        Set(ByVal value As Boolean)
            Me("comObject") = value
        End Set
    End Property

    <SettingsGroup("Members Types", 60)> _
    <UserScopedSetting()> _
    Public Property comForm() As Boolean
        Get
            Return CBool(Me("comForm"))
        End Get
        Set(ByVal value As Boolean)
            Me("comForm") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 70)> _
    Public Property comProperty() As Boolean
        Get
            Return CBool(Me("comProperty"))
        End Get
        Set(ByVal value As Boolean)
            Me("comProperty") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 80)> _
    Public Property comVariable() As Boolean
        Get
            Return CBool(Me("comVariable"))
        End Get
        Set(ByVal value As Boolean)
            Me("comVariable") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 90)> _
    Public Property comEnumeration() As Boolean
        Get
            Return CBool(Me("comEnumeration"))
        End Get
        Set(ByVal value As Boolean)
            Me("comEnumeration") = value
        End Set
    End Property

    <SettingsGroup("Members Types", 100)> _
    <UserScopedSetting()> _
    Public Property comStructure() As Boolean
        Get
            Return CBool(Me("comStructure"))
        End Get
        Set(ByVal value As Boolean)
            Me("comStructure") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 110)> _
    Public Property comDelegate() As Boolean
        Get
            Return CBool(Me("comDelegate"))
        End Get
        Set(ByVal value As Boolean)
            Me("comDelegate") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 120)> _
    Public Property comInterface() As Boolean
        Get
            Return CBool(Me("comInterface"))
        End Get
        Set(ByVal value As Boolean)
            Me("comInterface") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 140)> _
    Public Property comEventDecl() As Boolean
        Get
            Return CBool(Me("comEventDecl"))
        End Get
        Set(ByVal value As Boolean)
            Me("comEventDecl") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Members Types", 150)> _
    Public Property comDeclare() As Boolean
        Get
            Return CBool(Me("comDeclare"))
        End Get
        Set(ByVal value As Boolean)
            Me("comDeclare") = value
        End Set
    End Property

    ''' <summary>Specifies the code files that will be included in the compilation.</summary>
    <UserScopedSetting()> _
    <SettingsGroup("Files to Include", 100)> _
    Public Property comCodeFiles() As ProjectItemCollection
        Get
            ' Keys of this collection are relative paths. RefreshExcludedCodeFiles tests
            ' ContainsKey with each pool item's relative path, and ApplyExcludedCodeFiles adds
            ' items under those same paths.
            Return CType(Me("comCodeFiles"), ProjectItemCollection)
        End Get
        Set(ByVal value As ProjectItemCollection)
            Me("comCodeFiles") = value
        End Set
    End Property

    ''' <summary>List of project code files, that are not included in the compilation.</summary>
    <UserScopedSetting()> _
    <SettingsGroup("Files to Include", 200)> _
    Public Property ExcludedCodeFiles() As System.Collections.Generic.IList(Of String)
        Get
            ' ApplyExcludedCodeFiles reads this list as the files to include unless it contains
            ' OtherFilesMarker; in that case the remaining entries are the files left out.
            ' RefreshExcludedCodeFiles writes plain paths into it and does not add the marker.
            ' Equals compares this list only when comCodeFiles is Nothing.
            Return CType(Me("ExcludedCodeFiles"), System.Collections.Generic.IList(Of String))
        End Get
        Set(ByVal value As System.Collections.Generic.IList(Of String))
            Me("ExcludedCodeFiles") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False; showFormsSeparate is also off by default, while showInherited is on.
    ''' </summary>
    <SettingsGroup("Output", 1000)> _
    <UserScopedSetting()> _
    <SettingsDescription("Whether to Generate XML Doc File")> _
    Public Property comWriteDescription() As Boolean
        Get
            Return CBool(Me("comWriteDescription"))
        End Get
        Set(ByVal value As Boolean)
            Me("comWriteDescription") = value
        End Set
    End Property

    <SettingsGroup("What to Compile", 250)> _
    <SettingsDescription("Whether to List Forms Separately from Classes")> _
    <UserScopedSetting()> _
    Public Property showFormsSeparate() As Boolean
        Get
            Return CBool(Me("showFormsSeparate"))
        End Get
        Set(ByVal value As Boolean)
            Me("showFormsSeparate") = value
        End Set
    End Property

    <SettingsGroup("What to Compile", 260)> _
    <UserScopedSetting()> _
    <SettingsDescription("Whether to List Inherited Members")> _
    Public Property showInherited() As Boolean
        Get
            Return CBool(Me("showInherited"))
        End Get
        Set(ByVal value As Boolean)
            Me("showInherited") = value
        End Set
    End Property

    ''' <summary>
    ''' useConditionalCompilation defaults to False and conditionalConstants to an empty string;
    ''' this class stores the constants as free text and does not parse them.
    ''' </summary>
    <SettingsDescription("Whether to Use Conditional Compilation")> _
    <UserScopedSetting()> _
    <SettingsGroup("What to Compile", 500)> _
    Public Property useConditionalCompilation() As Boolean
        Get
            Return CBool(Me("useConditionalCompilation"))
        End Get
        Set(ByVal value As Boolean)
            Me("useConditionalCompilation") = value
        End Set
    End Property

    <SettingsDescription("Conditional Compilation Constants")> _
    <UserScopedSetting()> _
    <SettingsGroup("What to Compile", 510)> _
    Public Property conditionalConstants() As String
        Get
            Return CStr(Me("conditionalConstants"))
        End Get
        Set(ByVal value As String)
            Me("conditionalConstants") = value
        End Set
    End Property

    ''' <summary>
    ''' The [invisible] group is shared with rootNamespaceCommentStyle. SetDefaultValues sets this
    ''' value to 0.
    ''' </summary>
    <SettingsGroup("[invisible]", 100)> _
    <UserScopedSetting()> _
    Public Property indentMode() As Integer
        Get
            Return CInt(Me("indentMode"))
        End Get
        Set(ByVal value As Integer)
            Me("indentMode") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty string; its companion rootNamespaceCommentStyle defaults to
    ''' OutputFormat.Chm.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsDescription("Root Namespace Comment (VB only)")> _
    <SettingsGroup("Miscellanous", 100)> _
    Public Property rootNamespaceText() As String
        Get
            Return CStr(Me("rootNamespaceText"))
        End Get
        Set(ByVal value As String)
            Me("rootNamespaceText") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("[invisible]", 100)> _
    Public Property rootNamespaceCommentStyle() As OutputFormat
        Get
            Return CType(Me("rootNamespaceCommentStyle"), OutputFormat)
        End Get
        Set(ByVal value As OutputFormat)
            Me("rootNamespaceCommentStyle") = value
        End Set
    End Property

    <SettingsGroup("Output", 700)> _
    <SettingsDescription("Page Footer Text")> _
    <UserScopedSetting()> _
    Public Property pageFooterText() As String
        Get
            Return CStr(Me("pageFooterText"))
        End Get
        Set(ByVal value As String)
            Me("pageFooterText") = value
        End Set
    End Property

    <SettingsGroup("Output", 420)> _
    <UserScopedSetting()> _
    <SettingsDescription("How to Include Source Code in Documentation")> _
    Public Property insertSourceGlobal() As Integer
        Get
            Return CInt(Me("insertSourceGlobal"))
        End Get
        Set(ByVal value As Integer)
            Me("insertSourceGlobal") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Output", 430)> _
    <SettingsDescription("Whether to Remove Line Continuations from Source Code (VB only)")> _
    Public Property unbreakSourceLines() As Boolean
        Get
            Return CBool(Me("unbreakSourceLines"))
        End Get
        Set(ByVal value As Boolean)
            Me("unbreakSourceLines") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsDescription("Whether to Remove Attributes from Syntax Section")> _
    <SettingsGroup("Output", 410)> _
    Public Property removeAttributes() As Boolean
        Get
            Return CBool(Me("removeAttributes"))
        End Get
        Set(ByVal value As Boolean)
            Me("removeAttributes") = value
        End Set
    End Property

    ''' <summary>
    ''' Stored unresolved, possibly containing $(ProjectDir), $(SolutionDir) or $(VSdocmanDir); read
    ''' ResolvedOutputPath to get the substituted form. The default is $(ProjectDir)VSdoc.
    ''' </summary>
    <SettingsGroup("Output", 110)> _
    <UserScopedSetting()> _
    <SettingsDescription("Output Folder")> _
    Public Property outputPath() As String
        Get
            Return CStr(Me("outputPath"))
        End Get
        Set(ByVal value As String)
            Me("outputPath") = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the folder settings, the default is built directly from HelpSettings.CurrentDocPath
    ''' rather than from a token, and this class has no Resolved wrapper for it.
    ''' </summary>
    <SettingsDescription("Documentation Format")> _
    <UserScopedSetting()> _
    <SettingsGroup("Output", 200)> _
    Public Property templatePath() As String
        Get
            Return CStr(Me("templatePath"))
        End Get
        Set(ByVal value As String)
            Me("templatePath") = value
        End Set
    End Property

    ''' <summary>
    ''' The default $(VSdocmanDir)Templates needs no separator, because UpdateDirectories always
    ''' gives the tool root a trailing backslash when it resolves it.
    ''' </summary>
    <SettingsDescription("Templates Folder")> _
    <SettingsGroup("Output", 220)> _
    <UserScopedSetting()> _
    Public Property templateFolder() As String
        Get
            Return CStr(Me("templateFolder"))
        End Get
        Set(ByVal value As String)
            Me("templateFolder") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to an empty string, which ResolvePath returns unchanged as an empty string.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsGroup("Output", 130)> _
    <SettingsDescription("External Files Folder")> _
    Public Property externalFilesFolder() As String
        Get
            Return CStr(Me("externalFilesFolder"))
        End Get
        Set(ByVal value As String)
            Me("externalFilesFolder") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to en-US.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsDescription("Output Language (locale)")> _
    <SettingsGroup("Output", 210)> _
    Public Property templateLocale() As String
        Get
            Return CStr(Me("templateLocale"))
        End Get
        Set(ByVal value As String)
            Me("templateLocale") = value
        End Set
    End Property

    ''' <summary>
    ''' The three custom variables are free strings that all default to empty; nothing in this class
    ''' reads them.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsDescription("Custom variable 1")> _
    <SettingsGroup("Miscellanous", 200)> _
    Public Property customVar1() As String
        Get
            Return CStr(Me("customVar1"))
        End Get
        Set(ByVal value As String)
            Me("customVar1") = value
        End Set
    End Property

    <SettingsDescription("Custom variable 2")> _
    <UserScopedSetting()> _
    <SettingsGroup("Miscellanous", 210)> _
    Public Property customVar2() As String
        Get
            Return CStr(Me("customVar2"))
        End Get
        Set(ByVal value As String)
            Me("customVar2") = value
        End Set
    End Property

    <SettingsGroup("Miscellanous", 220)> _
    <SettingsDescription("Custom variable 3")> _
    <UserScopedSetting()> _
    Public Property customVar3() As String
        Get
            Return CStr(Me("customVar3"))
        End Get
        Set(ByVal value As String)
            Me("customVar3") = value
        End Set
    End Property

    <SettingsDescription("Name Format of Generated Files")> _
    <SettingsGroup("Output", 800)> _
    <UserScopedSetting()> _
    Public Property fileNamingConvention() As Toggle
        Get
            Return CType(Me("fileNamingConvention"), Toggle)
        End Get
        Set(ByVal value As Toggle)
            Me("fileNamingConvention") = value
        End Set
    End Property

    ''' <summary>
    ''' By group order, C# (100) comes before VB (200), C++ (300) and JScript (400). All four
    ''' default to True.
    ''' </summary>
    <SettingsGroup("Languages to be Included in the Syntax Section", 200)> _
    <UserScopedSetting()> _
    Public Property generateVbSyntax() As Boolean
        Get
            Return CBool(Me("generateVbSyntax"))
        End Get
        Set(ByVal value As Boolean)
            Me("generateVbSyntax") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Languages to be Included in the Syntax Section", 100)> _
    Public Property generateCsharpSyntax() As Boolean
        Get
            Return CBool(Me("generateCsharpSyntax"))
        End Get
        Set(ByVal value As Boolean)
            Me("generateCsharpSyntax") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Languages to be Included in the Syntax Section", 300)> _
    Public Property generateCppSyntax() As Boolean
        Get
            Return CBool(Me("generateCppSyntax"))
        End Get
        Set(ByVal value As Boolean)
            Me("generateCppSyntax") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Languages to be Included in the Syntax Section", 400)> _
    Public Property generateJscriptSyntax() As Boolean
        Get
            Return CBool(Me("generateJscriptSyntax"))
        End Get
        Set(ByVal value As Boolean)
            Me("generateJscriptSyntax") = value
        End Set
    End Property

    ''' <summary>
    ''' The platform and framework settings are plain text lists. The first three have
    ''' comma-separated defaults, and the rest default to empty strings.
    ''' </summary>
    <SettingsGroup("Platforms and Versions", 100)> _
    <UserScopedSetting()> _
    <SettingsDescription("Platforms Shown in Documentation")> _
    Public Property supportedPlatforms() As String
        Get
            Return CStr(Me("supportedPlatforms"))
        End Get
        Set(ByVal value As String)
            Me("supportedPlatforms") = value
        End Set
    End Property

    <SettingsDescription(".NET Framework Versions")> _
    <SettingsGroup("Platforms and Versions", 110)> _
    <UserScopedSetting()> _
    Public Property supportedNetFramework() As String
        Get
            Return CStr(Me("supportedNetFramework"))
        End Get
        Set(ByVal value As String)
            Me("supportedNetFramework") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Platforms and Versions", 120)> _
    <SettingsDescription(".NET Framework Client Profile Versions")> _
    Public Property supportedNetFrameworkClientProfile() As String
        Get
            Return CStr(Me("supportedNetFrameworkClientProfile"))
        End Get
        Set(ByVal value As String)
            Me("supportedNetFrameworkClientProfile") = value
        End Set
    End Property

    <SettingsGroup("Platforms and Versions", 130)> _
    <UserScopedSetting()> _
    <SettingsDescription("Portable Class Library")> _
    Public Property supportedPortableClassLibrary() As String
        Get
            Return CStr(Me("supportedPortableClassLibrary"))
        End Get
        Set(ByVal value As String)
            Me("supportedPortableClassLibrary") = value
        End Set
    End Property

    <SettingsGroup("Platforms and Versions", 140)> _
    <UserScopedSetting()> _
    <SettingsDescription(".NET for Windows Store apps Versions")> _
    Public Property supportedNetForWindowsStoreApps() As String
        Get
            Return CStr(Me("supportedNetForWindowsStoreApps"))
        End Get
        Set(ByVal value As String)
            Me("supportedNetForWindowsStoreApps") = value
        End Set
    End Property

    <SettingsDescription(".NET Compact Framework Versions")> _
    <SettingsGroup("Platforms and Versions", 200)> _
    <UserScopedSetting()> _
    Public Property supportedNetCompactFramework() As String
        Get
            Return CStr(Me("supportedNetCompactFramework"))
        End Get
        Set(ByVal value As String)
            Me("supportedNetCompactFramework") = value
        End Set
    End Property

    <SettingsGroup("Platforms and Versions", 300)> _
    <SettingsDescription("XNA Framework Versions")> _
    <UserScopedSetting()> _
    Public Property supportedXnaFramework() As String
        Get
            Return CStr(Me("supportedXnaFramework"))
        End Get
        Set(ByVal value As String)
            Me("supportedXnaFramework") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsDescription("Other Frameworks")> _
    <SettingsGroup("Platforms and Versions", 400)> _
    Public Property supportedOthers() As String
        Get
            Return CStr(Me("supportedOthers"))
        End Get
        Set(ByVal value As String)
            Me("supportedOthers") = value
        End Set
    End Property

    <SettingsGroup("Output", 600)> _
    <UserScopedSetting()> _
    <SettingsDescription("Enumeration Items Sort Order")> _
    Public Property enumSorting() As Level
        Get
            Return CType(Me("enumSorting"), Level)
        End Get
        Set(ByVal value As Level)
            Me("enumSorting") = value
        End Set
    End Property

    ''' <summary>
    ''' The default depends on Project at the moment SetDefaultValues runs. A project named Billing
    ''' gives Billing Reference, and no project gives an empty string. Changing Project later does
    ''' not update the title.
    ''' </summary>
    <SettingsDescription("Documentation Title")> _
    <SettingsGroup("Output", 100)> _
    <UserScopedSetting()> _
    Public Property helpTitle() As String
        Get
            Return CStr(Me("helpTitle"))
        End Get
        Set(ByVal value As String)
            Me("helpTitle") = value
        End Set
    End Property

    ''' <summary>
    ''' Topics receive their owning profile when constructed (SetDefaultCustomTopics passes Me).
    ''' CopyTo therefore clones this collection with the target profile as the argument rather than
    ''' assigning it.
    ''' </summary>
    <SettingsGroup("Output", 300)> _
    <UserScopedSetting()> _
    <SettingsDescription("Custom Topics")> _
    Public Property customTopics() As TopicCollection
        Get
            Return CType(Me("customTopics"), TopicCollection)
        End Get
        Set(ByVal value As TopicCollection)
            Me("customTopics") = value
        End Set
    End Property

    ''' <summary>
    ''' This flag, allowMacrosInComments and dontSortSeeAlsoList sit at high Miscellanous order
    ''' values, are described as hidden, and all default to False.
    ''' </summary>
    <SettingsGroup("Miscellanous", 1000)> _
    <UserScopedSetting()> _
    <SettingsDescription("linkForExternalNotInFramework (hidden, see help)")> _
    Public Property linkForExternalNotInFramework() As Boolean
        Get
            Return CBool(Me("linkForExternalNotInFramework"))
        End Get
        Set(ByVal value As Boolean)
            Me("linkForExternalNotInFramework") = value
        End Set
    End Property

    <SettingsDescription("allowMacrosInComments (hidden, see help)")> _
    <SettingsGroup("Miscellanous", 1100)> _
    <UserScopedSetting()> _
    Public Property allowMacrosInComments() As Boolean
        Get
            Return CBool(Me("allowMacrosInComments"))
        End Get
        Set(ByVal value As Boolean)
            Me("allowMacrosInComments") = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    <UserScopedSetting()> _
    <SettingsGroup("Output", 120)> _
    <SettingsDescription("Whether to Empty the Output Folder Before Compilation")> _
    Public Property emptyOutputFolder() As Boolean
        Get
            Return CBool(Me("emptyOutputFolder"))
        End Get
        Set(ByVal value As Boolean)
            Me("emptyOutputFolder") = value
        End Set
    End Property

    <UserScopedSetting()> _
    <SettingsGroup("Miscellanous", 1200)> _
    <SettingsDescription("dontSortSeeAlsoList (hidden, see help)")> _
    Public Property dontSortSeeAlsoList() As Boolean
        Get
            Return CBool(Me("dontSortSeeAlsoList"))
        End Get
        Set(ByVal value As Boolean)
            Me("dontSortSeeAlsoList") = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Caches the base collection in the shared field only for exact ProjectProfile instances. A
    ''' subclass gets the base result on every call, so its property set is never stored in, or read
    ''' from, the cache that ProjectProfile instances share.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides ReadOnly Property Properties() As System.Configuration.SettingsPropertyCollection
        Get
            If Me.GetType IsNot GetType(ProjectProfile) Then
                Return MyBase.Properties
            End If

            If properties_ Is Nothing Then properties_ = MyBase.Properties
            Return properties_
        End Get
    End Property

#Region "Properties - Project Helper"
    ''' <summary>
    ''' Passes pageFooterText through unchanged, without resolving any tokens or markup.
    ''' </summary>
    Private ReadOnly Property strPageFooterText() As String
        Get
            Return Me.pageFooterText
        End Get
    End Property

    Friend Property Project() As EnvDTE.Project
        Get
            Return _prj
        End Get
        Set(ByVal Value As EnvDTE.Project)
            _prj = Value
            ' Any assignment, including Nothing, recomputes all three cached roots immediately.
            ' Paths resolved afterward therefore follow the new project, and Nothing makes the
            ' project and solution tokens map to themselves.
            Me.UpdateDirectories()
        End Set
    End Property

    Friend ReadOnly Property ResolvedOutputPath() As String
        Get
            ' Example: with project file C:\Work\App\App.vbproj and the default setting, this
            ' returns C:\Work\App\VSdoc.
            Return Me.ResolvePath(outputPath)
        End Get
    End Property

    Friend ReadOnly Property ResolvedExternalFilesFolder() As String
        Get
            Return Me.ResolvePath(externalFilesFolder)
        End Get
    End Property

    Friend ReadOnly Property ResolvedTemplateFolder() As String
        Get
            Return Me.ResolvePath(templateFolder)
        End Get
    End Property

    Public Property SelectedCodeFiles() As ProjectItemCollection
        Get
            ' Not part of the settings store; SetDefaultValues, CopyTo and the two
            ' ExcludedCodeFiles methods read it, and the two methods fill it lazily.
            Return _selectedCodeFiles
        End Get
        Set(ByVal value As ProjectItemCollection)
            _selectedCodeFiles = value
        End Set
    End Property

    Protected Overridable ReadOnly Property VsdocmanDir() As String
        Get
            ' If UpdateDirectories throws before this field is set, it stays Nothing and each
            ' later access calls UpdateDirectories again.
            If _vsdocmanDir Is Nothing Then Me.UpdateDirectories()
            Return _vsdocmanDir
        End Get
    End Property

    Protected Overridable ReadOnly Property ProjectDir() As String
        Get
            ' Overridable, so a subclass can supply its own root; ResolvePath reads the roots
            ' through these properties rather than through the fields.
            If _projectDir Is Nothing Then UpdateDirectories()
            Return _projectDir
        End Get
    End Property

    Protected Overridable ReadOnly Property SolutionDir() As String
        Get
            If _solutionDir Is Nothing Then UpdateDirectories()
            Return _solutionDir
        End Get
    End Property
#End Region

    Public Sub New()
        ' Hands the shared cache to the base. It stays Nothing until the Properties getter of an
        ' exact ProjectProfile has run once.
        MyBase.New(properties_)
    End Sub

    Protected Sub New(ByVal props As System.Configuration.SettingsPropertyCollection)
        ' Lets a subclass supply its own property collection instead of the shared cache.
        MyBase.new(props)
    End Sub

    ''' <summary>
    ''' Resets every setting to its default. Order matters in two places. helpTitle must be set
    ''' before SetDefaultCustomTopics, which names the root topic after it. comCodeFiles is first
    ''' reset to an empty collection and then replaced by SelectedCodeFiles when that pool exists,
    ''' so the defaults select the whole current pool.
    ''' </summary>
    Public Overrides Sub SetDefaultValues()
        With Me
            .regexFilters = New FilterCollection
            .comNonCommented = True
            .comPublic = True
            .comPrivate = False
            .comFriend = False
            .comProtected = True
            .comProtectedFriend = True
            .comConstant = True
            .comEvent = True
            .comMethod = True
            .comStdModule = True
            .comObject = True
            .comForm = True
            .comProperty = True
            .comVariable = True
            .comEnumeration = True
            .comStructure = True
            .comDelegate = True
            .comInterface = True
            .comEventDecl = True
            .comDeclare = True
            .comWriteDescription = False
            .useConditionalCompilation = False
            .conditionalConstants = String.Empty
            .showFormsSeparate = False
            .showInherited = True

            .indentMode = 0

            .insertSourceGlobal = 0
            .unbreakSourceLines = False
            .removeAttributes = False

            .generateVbSyntax = True
            .generateCsharpSyntax = True
            .generateCppSyntax = True
            .generateJscriptSyntax = True

            .supportedPlatforms = "Windows Phone 8.1, Windows Phone 8, Windows 8.1, Windows Server 2012 R2, Windows 8, Windows Server 2012, Windows 7, Windows Vista SP2, Windows Server 2008 (Server Core Role not supported), Windows Server 2008 R2 (Server Core Role supported with SP1 or later; Itanium not supported)"
            .supportedNetFramework = "4.6, 4.5, 4, 3.5, 3.0, 2.0, 1.1, 1.0"
            .supportedNetFrameworkClientProfile = "4, 3.5 SP1"
            .supportedPortableClassLibrary = ""
            .supportedNetForWindowsStoreApps = ""
            .supportedNetCompactFramework = ""
            .supportedXnaFramework = ""
            .supportedOthers = ""

            .rootNamespaceText = String.Empty
            .rootNamespaceCommentStyle = OutputFormat.Chm

            .pageFooterText = "Generated with <see href=""http://www.docs-vendor.example/vsdocman/overview.html"">VSdocman</see>"

            .customVar1 = String.Empty
            .customVar2 = String.Empty
            .customVar3 = String.Empty

            ' Stored with tokens. The Resolved properties substitute them when read, so these
            ' values follow whatever Project is set at that time.
            .outputPath = "$(ProjectDir)VSdoc"
            .templatePath = HelpSettings.CurrentDocPath & "\Templates\html_msdn10_lightweight.vbdt"
            .templateFolder = "$(VSdocmanDir)Templates"
            .externalFilesFolder = String.Empty

            .fileNamingConvention = Toggle.On

            .templateLocale = "en-US"

            .enumSorting = Level.Medium

            ' With no project, the title is empty, so the root topic created next also gets an
            ' empty title.
            If Me.Project Is Nothing Then
                .helpTitle = String.Empty
            Else
                .helpTitle = Me.Project.Name & " Reference"
            End If

            'custom topics for default project settings
            SetDefaultCustomTopics()

            .linkForExternalNotInFramework = False
            .allowMacrosInComments = False
            .emptyOutputFolder = False
            .dontSortSeeAlsoList = False

            'reset list of selected code files to be compiled
            .comCodeFiles = New ProjectItemCollection()

            'if there are already some selected code files, use them
            If Me.SelectedCodeFiles IsNot Nothing Then
                .comCodeFiles = Me.SelectedCodeFiles
            End If
        End With 'Me
    End Sub

    Private Sub SetDefaultCustomTopics()
        ' The root takes its display text from helpTitle and its name from Topic2.StripTopicName
        ' of the same text, with an empty summary as its content. It is flagged as the default
        ' topic.
        Dim rootTopic As New Topic2(Me.helpTitle, Topic2.StripTopicName(Me.helpTitle), LineList.FromText("<summary></summary>"), False, False, Me)
        rootTopic.IsDefault = True

        ' The only child has an empty title, empty name and no lines. Its fifth constructor
        ' argument is True, whereas the root's is False, and its Namespaces are set to empty.
        Dim emptyFolder As New Topic2(String.Empty, String.Empty, New LineList(), False, True, Me)
        emptyFolder.Namespaces = String.Empty
        rootTopic.Topics.AddTopic(emptyFolder)
        ' The collection is replaced as a whole, so any earlier custom topics are dropped.
        Me.customTopics = New TopicCollection()
        Me.customTopics.AddTopic(rootTopic)
    End Sub 'SetDefaultCustomTopics

    ''' <summary>
    ''' The base copy handles simple values, and this override adds the reference-typed state.
    ''' Project and SelectedCodeFiles are copied whatever propsToCopy holds, and setting Project on
    ''' the target recomputes its directories. The three collection settings are copied only when
    ''' propsToCopy has an entry with that name. A Nothing source becomes a new empty collection, so
    ''' a copied collection is never Nothing on the target.
    ''' </summary>
    Protected Overrides Sub CopyTo(ByVal target As Profile, ByVal propsToCopy As System.Configuration.SettingsPropertyCollection)
        'copy basic type properties by default
        MyBase.CopyTo(target, propsToCopy)

        'copy complex types
        Dim p As ProjectProfile = TryCast(target, ProjectProfile)
        ' TryCast yields Nothing for a target of another Profile type, and then only the base copy
        ' applies.
        If p IsNot Nothing Then
            p.Project = Me.Project
            p.SelectedCodeFiles = Me.SelectedCodeFiles

            'copy any other non-simple reference types

            If propsToCopy("regexFilters") IsNot Nothing Then
                If Me.regexFilters IsNot Nothing Then
                    p.regexFilters = Me.regexFilters.Clone()
                Else
                    p.regexFilters = New FilterCollection()
                End If
            End If

            If propsToCopy("customTopics") IsNot Nothing Then
                If Me.customTopics IsNot Nothing Then
                    ' Passes the target profile, the same kind of owner reference each Topic2
                    ' receives when it is constructed.
                    p.customTopics = Me.customTopics.Clone(p)
                Else
                    p.customTopics = New TopicCollection()
                End If
            End If

            If propsToCopy("comCodeFiles") IsNot Nothing Then
                If Me.comCodeFiles IsNot Nothing Then
                    p.comCodeFiles = Me.comCodeFiles.Rekey()
                Else
                    p.comCodeFiles = New ProjectItemCollection()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Requires the exact same runtime type, so a subclass instance never equals a ProjectProfile.
    ''' Project is compared by reference. regexFilters and customTopics are compared by their XML
    ''' text, so two separately built collections with the same content count as equal.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing OrElse Me.GetType IsNot obj.GetType Then
            Return False
        End If

        Dim p As ProjectProfile = CType(obj, ProjectProfile)

        'first compare simple properties
        If Not Me.BasicTypesPropertiesEqual(p) Then
            Return False
        End If

        'now compare complex or reference types
        If p.ProfileName <> Me.ProfileName Then
            Return False
        End If

        If p.Project IsNot Me.Project Then
            Return False
        End If

        ' When exactly one side is Nothing, the IsNot test in the ElseIf is True and the profiles
        ' differ; when both are Nothing, it is False and the comparison goes on.
        If Me.regexFilters IsNot Nothing AndAlso p.regexFilters IsNot Nothing Then
            If Me.regexFilters.ToXmlString() <> p.regexFilters.ToXmlString() Then
                Return False
            End If
        ElseIf Me.regexFilters IsNot p.regexFilters Then
            Return False
        End If

        If Me.customTopics IsNot Nothing AndAlso p.customTopics IsNot Nothing Then
            If Me.customTopics.Xml_SerializeTopic() <> p.customTopics.Xml_SerializeTopic() Then
                Return False
            End If
        ElseIf Me.customTopics IsNot p.customTopics Then
            Return False
        End If

        ' Without comCodeFiles on this profile, the selection is judged by ExcludedCodeFiles: the
        ' counts must match and every entry here must appear in the other list, so [a.vb, b.vb]
        ' equals [b.vb, a.vb]. If either list is Nothing, this check is skipped.
        If Me.comCodeFiles Is Nothing Then
            If Me.ExcludedCodeFiles IsNot Nothing AndAlso p.ExcludedCodeFiles IsNot Nothing Then
                If Me.ExcludedCodeFiles.Count <> p.ExcludedCodeFiles.Count Then
                    Return False
                End If

                For Each strFile As String In Me.ExcludedCodeFiles
                    If Not p.ExcludedCodeFiles.Contains(strFile) Then
                        Return False
                    End If
                Next
            End If
        Else
            ' Counts must match first. Both collections are then sorted in place so that matching
            ' items line up, which also changes the order stored in both profiles.
            If p.comCodeFiles Is Nothing OrElse Me.comCodeFiles.Count <> p.comCodeFiles.Count Then
                Return False
            End If
            Me.comCodeFiles.SortItems()
            p.comCodeFiles.SortItems()

            ' Copied into an indexable list so the next loop can step through this side by
            ' position while enumerating the other side.
            Dim fileItems As System.Collections.Generic.List(Of EnvDTE.ProjectItem) = New System.Collections.Generic.List(Of EnvDTE.ProjectItem)
            For Each fileItem As EnvDTE.ProjectItem In Me.comCodeFiles
                fileItems.Add(fileItem)
            Next fileItem

            Dim index As Integer = 0
            For Each fileItem As EnvDTE.ProjectItem In p.comCodeFiles
                ' IsNot tests object identity, so two distinct ProjectItem objects for the same
                ' file count as different.
                If fileItem IsNot fileItems(index) Then
                    Return False
                End If
                index += 1
            Next fileItem
        End If

        'nothing found different
        Return True
    End Function


#Region "Project Helper"
    ''' <summary>
    ''' Replaces each token wherever it occurs, then trims one trailing backslash. All three roots
    ''' are read even when the string has no token, so the first call can trigger UpdateDirectories.
    ''' With no project, the two project tokens map to themselves and stay in the result. Nothing is
    ''' returned as Nothing.
    ''' </summary>
    Protected Overridable Function ResolvePath(ByVal directory As String) As String
        If directory IsNot Nothing Then
            directory = directory.Replace("$(ProjectDir)", Me.ProjectDir())
            directory = directory.Replace("$(SolutionDir)", Me.SolutionDir())
            directory = directory.Replace("$(VSdocmanDir)", Me.VsdocmanDir)
            ' Only one backslash is removed: C:\Out\ becomes C:\Out, while C:\Out\\ becomes
            ' C:\Out\.
            If directory.EndsWith("\") Then
                directory = directory.Substring(0, directory.Length - 1)
            End If
        End If

        Return directory
    End Function

    ''' <summary>
    ''' Recomputes all three roots, giving each a trailing backslash so that values like
    ''' $(ProjectDir)VSdoc join without a separator. Any exception ends the update silently. Fields
    ''' not yet reached then keep their previous values, or stay Nothing, in which case the lazy
    ''' getters retry.
    ''' </summary>
    Private Sub UpdateDirectories()
        Try
            _vsdocmanDir = HelpSettings.CurrentDocPath

            If Not _vsdocmanDir.EndsWith("\") Then _vsdocmanDir &= "\"

            If Not Me.Project Is Nothing Then
                _projectDir = System.IO.Path.GetDirectoryName(Me.Project.FullName)
                ' For a solution folder, the root becomes the solution's directory joined with the
                ' name from GetFolderName. With the solution in C:\Work and a folder name of Libs,
                ' that gives C:\Work\Libs\.
                If DteProjectHelper.IsSolutionFolder(Me.Project) Then
                    ' If building this path throws, the GetDirectoryName result assigned just
                    ' above is kept.
                    Try
                        Dim strProjPath As String = Me.Project.FullName
                        Dim strRelPath As String = DteProjectHelper.GetFolderName(strProjPath)
                        Dim strAbsPath As String = System.IO.Path.GetDirectoryName(DteProjectHelper.GetSolutionPath(Me.Project.DTE.Solution))
                        If Not strAbsPath.EndsWith("\") Then strAbsPath &= "\"
                        _projectDir = String.Format("{0}{1}\", strAbsPath, strRelPath)
                    Catch
                    End Try
                End If

                If Not _projectDir.EndsWith("\") Then _projectDir &= "\"
            Else
                ' The token maps to itself, so ResolvePath leaves $(ProjectDir) in place instead
                ' of producing a wrong absolute path.
                _projectDir = "$(ProjectDir)"
            End If

            If Not Me.Project Is Nothing Then
                ' The solution root comes from DteProjectHelper.GetSolutionPath for the project's
                ' own DTE solution.
                _solutionDir = System.IO.Path.GetDirectoryName(DteProjectHelper.GetSolutionPath(Me.Project.DTE.Solution))
                If Not _solutionDir.EndsWith("\") Then _solutionDir &= "\"
            Else
                _solutionDir = "$(SolutionDir)"
            End If
        Catch 'general exception
            'not critical error
        End Try
    End Sub

    ''' <summary>
    ''' Fills the list of excluded code files with the project files that are not in the compiled code files.
    ''' </summary>
    Public Sub RefreshExcludedCodeFiles()
        ' Does nothing when comCodeFiles is Nothing, leaving the existing list as it is. Otherwise
        ' it starts a new list and records the relative path of each pool item that comCodeFiles
        ' lacks. Example: a pool of a.vb, b.vb and c.vb with comCodeFiles keyed a.vb gives [b.vb,
        ' c.vb]. An exception stops the loop, and the entries added so far remain.
        Try
            If Me.comCodeFiles IsNot Nothing Then
                Me.ExcludedCodeFiles = New System.Collections.Generic.List(Of String)

                If Me.SelectedCodeFiles Is Nothing Then
                    Me.SelectedCodeFiles = DteProjectHelper.GetAllProjectItems(Me.Project)
                End If

                ' Sorting the pool first makes the list follow the pool's sorted order.
                Me.SelectedCodeFiles.SortItems()

                Dim basePath As String = Nothing
                For Each item As EnvDTE.ProjectItem In Me.SelectedCodeFiles
                    ' The base path comes from the first item's project only, so every path is
                    ' made relative to that single project.
                    If basePath Is Nothing Then
                        basePath = DteProjectHelper.GetContainingProjectPath(item)
                    End If
                    Dim FilePath As String = DteProjectHelper.GetProjectItemRelativePath(item, basePath)
                    If Not comCodeFiles.ContainsKey(FilePath) Then
                        Me.ExcludedCodeFiles.Add(FilePath)
                    End If
                Next
            End If
        Catch ex As System.Exception 'general exception
        End Try
    End Sub

    ''' <summary>Rebuilds the compiled code files from the stored file list.</summary>
    Public Sub ApplyExcludedCodeFiles()
        ' comCodeFiles is assigned only at the end, so it stays unchanged when the list is Nothing
        ' or when anything throws. A repeated path makes Dictionary.Add throw, so a list with
        ' duplicates is not applied at all.
        Try
            If Me.ExcludedCodeFiles IsNot Nothing Then
                If Me.SelectedCodeFiles Is Nothing Then
                    Me.SelectedCodeFiles = DteProjectHelper.GetAllProjectItems(Me.Project)
                End If

                'build lookup from the stored file list
                Dim FilesHash As New System.Collections.Generic.Dictionary(Of String, String)
                For Each FileStr As String In Me.ExcludedCodeFiles
                    FilesHash.Add(FileStr, FileStr)
                Next

                Dim isExclusionList As Boolean = False 'all other files are selected if the marker item is present
                ' Example: [++++, b.vb] with a pool of a.vb, b.vb and c.vb selects a.vb and c.vb.
                If FilesHash.ContainsKey(OtherFilesMarker) Then
                    isExclusionList = True
                    FilesHash.Remove(OtherFilesMarker)
                End If

                Dim newSelectedCodeFiles As New ProjectItemCollection()

                If isExclusionList Then
                    Dim basePath As String = Nothing
                    'add all project items, except those from the list
                    For Each item As EnvDTE.ProjectItem In Me.SelectedCodeFiles
                        ' As in RefreshExcludedCodeFiles, paths are made relative to the first
                        ' pool item's project so they match the stored strings.
                        If basePath Is Nothing Then
                            basePath = DteProjectHelper.GetContainingProjectPath(item)
                        End If
                        Dim FilePath As String = DteProjectHelper.GetProjectItemRelativePath(item, basePath)
                        If Not FilesHash.ContainsKey(FilePath) Then
                            newSelectedCodeFiles.Add(item, FilePath)
                        End If
                    Next
                Else
                    ' Example: [a.vb, z.vb] with no z.vb in the pool selects only a.vb; paths
                    ' without a matching item are dropped without notice. The lookup relies on the
                    ' pool being keyed by the same relative paths.
                    For Each FilePath As String In FilesHash.Values
                        Dim found As EnvDTE.ProjectItem = Nothing
                        Me.SelectedCodeFiles.TryGetValue(FilePath, found)
                        If Not found Is Nothing Then
                            newSelectedCodeFiles.Add(found, FilePath)
                        End If
                    Next
                End If

                Me.comCodeFiles = newSelectedCodeFiles
            End If

        Catch 'general exception
        End Try
    End Sub 'ApplyExcludedCodeFiles

#End Region

End Class 'ProjectProfile

End Namespace
