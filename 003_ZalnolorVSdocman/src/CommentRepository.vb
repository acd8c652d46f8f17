' Builds and serves an in-memory index of the code elements that the Visual Studio code model
' reports for the projects chosen for documentation. Initialize runs PrepareRepository once. That
' walks the files of each project profile through GetCodeElementDetails and sorts accepted
' elements into one collection per kind plus AllItems; it then removes forms, adds
' attached-property helpers and reattaches web site elements. The Get...Members functions answer
' page-building queries by scanning those kind collections for the children of a type or
' namespace, optionally merging inherited members, and cache each answer on the queried
' CodeMember2. The current ProjectProfile, the type filter and the shared sort counter carry state
' between steps, so the constructor, Initialize and then the queries must run in that order.
Imports System.Collections.Specialized
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' Container for repository of all code elements from the specified document items.
''' </summary>
Friend Class CommentRepository
#Region "Fields"
    ''' <summary>
    ''' Running sort number handed first to custom topics and then to each created code element, in
    ''' creation order; InitializeRepository restarts it at 100 and it is stored as text in
    ''' SortOrder.
    ''' </summary>
    Private _sortIndex As Integer
#Region "Code element lists"
    ''' <summary>
    ''' List of all methods.
    ''' </summary>
    Friend _methods As CodeMemberCollection

    ''' <summary>
    ''' List of all properties.
    ''' </summary>
    Friend _properties As CodeMemberCollection

    ''' <summary>
    ''' List of all events.
    ''' </summary>
    Friend _events As CodeMemberCollection

    ''' <summary>
    ''' List of all classes and modules.
    ''' </summary>
    Friend _modules As CodeMemberCollection

    ''' <summary>
    ''' List of all interfaces.
    ''' </summary>
    Friend _interfaces As CodeMemberCollection

    ''' <summary>
    ''' List of all fields (variables).
    ''' </summary>
    Friend _variables As CodeMemberCollection

    ''' <summary>
    ''' List of all constants.
    ''' </summary>
    Friend _constants As CodeMemberCollection

    ''' <summary>
    ''' List of all structures.
    ''' </summary>
    Friend _structures As CodeMemberCollection

    ''' <summary>
    ''' List of all enumerations.
    ''' </summary>
    Friend _enumerations As CodeMemberCollection

    ''' <summary>
    ''' List of all API declarations.
    ''' </summary>
    Friend _declares As CodeMemberCollection

    ''' <summary>
    ''' List of all delegates.
    ''' </summary>
    Friend _delegates As CodeMemberCollection

    ''' <summary>
    ''' These three lists are created and cleared together with the lists above. _extensionMethods
    ''' holds the extension methods that are also kept in _methods, under the same cref key;
    ''' _attachedProperties holds the helper elements that AddPropertyHelpers builds from fields.
    ''' </summary>
    Friend _reservedItems As CodeMemberCollection
    Friend _extensionMethods As CodeMemberCollection
    Friend _attachedProperties As CodeMemberCollection

    ''' <summary>
    ''' List of all namespaces.
    ''' </summary>
    Friend _namespaces As CodeMemberCollection
#End Region
    ''' <summary>
    ''' Custom topics defined manualy by user.
    ''' </summary>
    Friend _customTopics As TopicCollection
    ''' <summary>
    ''' Every custom topic together with its nested topics, flattened into one list by
    ''' PrepareRepository and numbered through SortOrder.
    ''' </summary>
    Friend _mergedTopics As TopicCollection

    ''' <summary>
    ''' Members which were found but are not documented.
    ''' </summary>
    Private _excludedMembers As CodeMemberCollection
    ''' <summary>
    ''' Files whose code model was read during GetCodeElements4doc.
    ''' </summary>
    Friend _fileRegistry As FileCodeModelCollection
    ''' <summary>
    ''' Regex filter of the profile being processed; InitializeProject rebuilds it for each profile,
    ''' and it decides both which elements are stored and which inherited entries ShouldAdd accepts.
    ''' </summary>
    Private _typeFilter As TypeFilterMatcher

    Friend _cachedRepository As CodeMemberCollection = Nothing

    ''' <summary>
    ''' Three-state cache for HasCompatibleHost: True means the host has not been checked yet, False
    ''' means it is unsupported, and Unknown means it was found supported.
    ''' </summary>
    Private _hostCompatibility As TriState = TriState.[True]
    Private _isEnabled As Boolean = True

    ''' <summary>
    ''' Created lazily by MemberResolverInstance for one project and set back to Nothing whenever
    ''' the repository is reset.
    ''' </summary>
    Private _memberResolver As ProjectTypeCollector = Nothing
    Private _currentProject As EnvDTE.Project = Nothing

    ''' <summary>
    ''' _allItems holds every element; _projectItems holds only the elements of CurrentProject and
    ''' is rebuilt whenever CurrentProject or AllItems is assigned.
    ''' </summary>
    Private _allItems As CodeMemberCollection
    Private _projectItems As CodeMemberCollection

    ''' <summary>
    ''' _projectProfile is the profile being processed, which after PrepareRepository ends is the
    ''' last included one; _projectProfiles lists every included profile in processing order.
    ''' </summary>
    Private _projectProfile As ProjectProfile
    Private _preferences As Preferences
    Private _projectProfiles As List(Of ProjectProfile) = New List(Of ProjectProfile)
    Private _dte As EnvDTE.DTE

    ''' <summary>
    ''' Converter that ResolveBaseTypeString uses to turn a type reference into linked text.
    ''' </summary>
    Private ReadOnly _textConverter As ITextConverter

    ''' <summary>
    ''' Specifies whether Initialize() method was called for the instance.
    ''' </summary>
    Private _isInitialized As Boolean = False

    ''' <summary>
    ''' Conditional-compilation constants of the current profile, filled by
    ''' InitConditionalConstantCollection. StringDictionary stores its keys in lower case, so
    ''' lookups here ignore case.
    ''' </summary>
    Private _conditionalConstants As StringDictionary = New StringDictionary()
#End Region

#Region "Properties"

    ''' <summary>
    ''' Asks EditorBusyState.IsSupportedHost only on the first call and stores the answer in
    ''' _hostCompatibility; later calls return the stored answer without asking again. The property
    ''' is True only when the host was found supported, a state the field keeps as TriState.Unknown.
    ''' </summary>
    Friend ReadOnly Property HasCompatibleHost() As Boolean
        Get
            If _hostCompatibility = TriState.[True] Then
                If Not EditorBusyState.IsSupportedHost() Then
                    _hostCompatibility = TriState.[False]
                Else
                    _hostCompatibility = TriState.Unknown
                End If
            End If
            Return _hostCompatibility = TriState.Unknown
        End Get
    End Property

    Friend Property IsEnabled() As Boolean
        Get
            Return _isEnabled
        End Get
        Set(ByVal value As Boolean)
            _isEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Creates the collector on first use and replaces it whenever the active profile's project is
    ''' a different object from the one the current collector targets. Because InitializeProject
    ''' switches ActiveProject for each profile, callers should read this property again instead of
    ''' keeping an earlier instance.
    ''' </summary>
    Friend ReadOnly Property MemberResolverInstance() As ProjectTypeCollector
        Get
            If _memberResolver Is Nothing Then
                _memberResolver = New ProjectTypeCollector(ActiveProject, ProjectProfile, Preferences, IsEnabled, Me)
            ElseIf _memberResolver.TargetProject IsNot ActiveProject Then
                _memberResolver = New ProjectTypeCollector(ActiveProject, ProjectProfile, Preferences, IsEnabled, Me)
            End If
            Return _memberResolver
        End Get
    End Property

    ''' <summary>
    ''' Project to filter on. If set to Nothing, all code elements are returned.
    ''' </summary>
    Friend Property CurrentProject() As EnvDTE.Project
        Get
            Return _currentProject
        End Get
        Set(ByVal value As EnvDTE.Project)
            _currentProject = value
            ' Assigning a project rebuilds _projectItems from _allItems at once. The subset is its
            ' own collection, so while a project is set, elements added through the AllItems
            ' getter go into the subset only.
            If value IsNot Nothing Then
                _projectItems = getCodeElementsPerProjects(_allItems, value)
            Else
                _projectItems = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the full list when no project filter is set and the filtered subset otherwise; the
    ''' private setter also rebuilds the subset, keeping both in step after InitializeRepository or
    ''' Release replace the list.
    ''' </summary>
    Friend Property AllItems() As CodeMemberCollection
        Get
            If CurrentProject Is Nothing Then
                Return _allItems
            End If
            Return _projectItems
        End Get
        Private Set(ByVal value As CodeMemberCollection)
            _allItems = value
            If CurrentProject IsNot Nothing Then
                _projectItems = getCodeElementsPerProjects(_allItems, CurrentProject)
            End If
        End Set
    End Property

    Private ReadOnly Property ProjectProfile() As ProjectProfile
        Get
            Return _projectProfile
        End Get
    End Property

    Friend ReadOnly Property Preferences() As Preferences
        Get
            Return _preferences
        End Get
    End Property

    ''' <summary>
    ''' Nothing until a profile is chosen; InitializeRepository makes the first included profile
    ''' current, and InitializeProject switches it for each profile during PrepareRepository.
    ''' </summary>
    Private ReadOnly Property ActiveProject() As EnvDTE.Project
        Get
            If ProjectProfile Is Nothing Then
                Return Nothing
            End If
            Return ProjectProfile.Project
        End Get
    End Property

    Private ReadOnly Property ProjectProfiles() As List(Of ProjectProfile)
        Get
            Return _projectProfiles
        End Get
    End Property

    Private ReadOnly Property HostDte() As EnvDTE.DTE
        Get
            Return _dte
        End Get
    End Property

    ''' <summary>
    ''' Generated comments preprocessor.
    ''' </summary>
    Friend ReadOnly Property TextConverter() As ITextConverter
        Get
            Return _textConverter
        End Get
    End Property

    Public ReadOnly Property IsInitialized() As Boolean
        Get
            Return _isInitialized
        End Get
    End Property

#End Region

#Region "Public methods"
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    ''' <param name="dte">Instance of the IDE object.</param>
    ''' <param name="includedProjects">List of project profiles specifying which projects to be processed.</param>
    ''' <param name="customTopics">Custom topics to use.</param>
    ''' <param name="prefs">User preferences of the generation.</param>
    ''' <param name="commentPreprocessor">Converter used for the generated texts.</param>
    ''' <remarks>
    ''' Note that the repository is created in non-initialized state. To make it usable
    ''' for the normal run it is necessary to call <b>Initialize</b> method first.
    ''' </remarks>
    Public Sub New(ByVal dte As EnvDTE.DTE, ByVal includedProjects As List(Of ProjectProfile), ByVal customTopics As TopicCollection, ByVal prefs As Preferences, ByVal commentPreprocessor As ITextConverter)
        _dte = dte
        _projectProfiles = includedProjects
        _customTopics = customTopics
        _preferences = prefs
        _textConverter = commentPreprocessor
        ' Runs after the fields above are assigned, because InitializeRepository reads
        ' ProjectProfiles to pick the first profile as current. Nothing is analysed until
        ' Initialize is called.
        InitializeRepository()
    End Sub

    ''' <summary>
    ''' Builds the repository - iterates the included projects and populates the repository with code elements.
    ''' </summary>
    Public Sub Initialize()
        ' Repeated calls do nothing. _isInitialized is set only after PrepareRepository returns,
        ' so if that throws, the next call runs the whole analysis again.
        If IsInitialized Then
            Return
        End If
        ' Build the repository.
        PrepareRepository()
        _isInitialized = True
    End Sub

    Private Function GetInitializedItems() As CodeMemberCollection
        ' Callers get an InvalidOperationException instead of a half-built list when Initialize
        ' has not completed.
        EnsureInitialized()
        Return AllItems
    End Function

    Private Sub EnsureInitialized()
        If Not IsInitialized Then
            Throw New InvalidOperationException( _
                "The repository is not initialized. To execute the operation, you need to call Initialize method first.")
        End If
    End Sub

#End Region

#Region "Private methods"

    ''' <summary>
    ''' Prepares the repository for the current processing. It iterates over all commented projects and files and
    ''' inserts code elements into particular collections.
    ''' </summary>
    Private Sub PrepareRepository()
        ' Custom topics are flattened into one list; a topic whose FlattenTopics call throws is
        ' skipped with its subtree instead of stopping the run.
        _mergedTopics = New TopicCollection
        Dim topic As Topic2
        For Each topic In _customTopics
            Try
                _mergedTopics.AddRange(topic.FlattenTopics(True))
            Catch ex As Exception
            End Try
        Next
        ' Topics take the first sort numbers, 100, 101 and so on after InitializeRepository.
        ' GetCodeElementDetails then continues the same sequence, so every topic gets a lower
        ' number than the code elements of this run.
        For Each topic In _mergedTopics
            topic.SortOrder = CStr(_sortIndex)
            _sortIndex += 1
        Next

        ' All included projects and files are iterated in order to sucessively fill the repository.
        For Each profile As ProjectProfile In ProjectProfiles
            InitializeProject(profile)

            HelpSettings.Logger.Flush()
            ' ActiveProject here is the project of the profile that InitializeProject has just
            ' made current.
            HelpSettings.Logger.Write("Project: " & DteProjectHelper.GetFolderName(ActiveProject.Name))
            ' Display message for user.
            HelpSettings.ProgressDialog.SetStatus("Analysing the project")

            GetCodeElements4doc(HostDte)
        Next

        ' These three passes run once after all profiles, so they use the settings and type filter
        ' of the last processed profile. When forms are dropped, their fields are removed from
        ' _variables before AddPropertyHelpers scans that list, and FixCodeElementsEditPoints runs
        ' last so it also walks the helper elements in AllItems.
        RemoveForms()
        AddPropertyHelpers()
        FixCodeElementsEditPoints()
    End Sub

    ''' <summary>
    ''' Iterates over the source collection and filters only those code elements defined by the given project.
    ''' </summary>
    ''' <param name="source">The code elements to filter.</param>
    ''' <param name="project">The project to filter code elements of.</param>
    ''' <returns>A collection of code elements defined by the given project.</returns>
    Private Shared Function getCodeElementsPerProjects(ByVal source As CodeMemberCollection, ByVal project As EnvDTE.Project) As CodeMemberCollection
        Dim [lst] As New CodeMemberCollection

        For Each _codeElement As CodeMember2 In source
            ' Matching compares the UniqueName of each element's containing project with that of
            ' the given project, so two different Project objects for the same project still
            ' match. Elements keep their UniqueCrefId keys in the subset.
            If _codeElement.ContainingItem.ContainingProject.UniqueName.Equals(project.UniqueName) Then
                [lst].AddWithCrefId(_codeElement, _codeElement.UniqueCrefId)
            End If
        Next
        Return [lst]
    End Function

#Region "Initialize methods"
    ''' <summary>
    ''' Puts the object back into an empty, uninitialized state: new collections, cleared shared
    ''' name indexes, reset caches, a sort counter restarted at 100 and a host check to be repeated.
    ''' An existing current profile is kept; otherwise the first included profile becomes current so
    ''' that ActiveProject has a value before Initialize.
    ''' </summary>
    Private Sub InitializeRepository()
        AllItems = New CodeMemberCollection
        _methods = New CodeMemberCollection
        _properties = New CodeMemberCollection
        _events = New CodeMemberCollection
        _modules = New CodeMemberCollection
        _interfaces = New CodeMemberCollection
        _variables = New CodeMemberCollection
        _constants = New CodeMemberCollection
        _structures = New CodeMemberCollection
        _enumerations = New CodeMemberCollection
        _declares = New CodeMemberCollection
        _delegates = New CodeMemberCollection
        _reservedItems = New CodeMemberCollection
        _namespaces = New CodeMemberCollection
        _extensionMethods = New CodeMemberCollection
        _attachedProperties = New CodeMemberCollection
        _excludedMembers = New CodeMemberCollection
        ' These indexes live in HelpSettings and are shared, so creating a new repository also
        ' clears the indexes built by any earlier one.
        HelpSettings.IndexByName.Clear()
        HelpSettings.NameByIndex.Clear()
        _cachedRepository = Nothing
        _sortIndex = 100
        _fileRegistry = New FileCodeModelCollection
        _memberResolver = Nothing
        If ProjectProfile Is Nothing AndAlso ProjectProfiles IsNot Nothing AndAlso ProjectProfiles.Count > 0 Then
            _projectProfile = ProjectProfiles(0)
        End If
        _hostCompatibility = TriState.[True]
        DocumentIncluder.ResetCache()
        _isInitialized = False
    End Sub

    ''' <summary>
    ''' Switches every per-profile setting together. GetCodeElementDetails, ShouldAdd and
    ''' IsConditionDefined read these settings, so this must run before a profile's files are
    ''' analysed.
    ''' </summary>
    Private Sub InitializeProject(ByVal profile As ProjectProfile)
        _projectProfile = profile
        InitConditionalConstantCollection()
        _typeFilter = New TypeFilterMatcher(ProjectProfile.regexFilters)
    End Sub

    ''' <summary>
    ''' Splits the profile's comma-separated list, so " DEBUG , Trace" yields the entries DEBUG and
    ''' Trace. Each entry is stored under its trimmed text with the upper-cased text as its value.
    ''' Since StringDictionary lowers every key, the ContainsKey check stores a name that repeats in
    ''' another case only once.
    ''' </summary>
    Private Sub InitConditionalConstantCollection()
        _conditionalConstants = New StringDictionary()
        Dim strArray As String() = ProjectProfile.conditionalConstants.Split(",".ToCharArray)
        For Each constant As String In strArray
            Dim key As String = constant.Trim.ToUpper
            If Not _conditionalConstants.ContainsKey(key) Then
                _conditionalConstants.Add(constant.Trim, key)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Determines whether the specified condition is defined in the project profile.
    ''' </summary>
    ''' <param name="condition">The condition to look up.</param>
    ''' <returns>
    '''   <c>true</c> if the condition is among the conditional constants of the project profile; otherwise, <c>false</c>.
    ''' </returns>
    Private Function IsConditionDefined(ByVal condition As String) As Boolean
        ' Case does not matter, because the key is upper-cased here and StringDictionary lowers
        ' keys anyway. The whole string must equal one listed constant: with the constants
        ' DEBUG,TRACE, the condition trace is defined and TEST is not.
        Return _conditionalConstants.ContainsKey(condition.ToUpper)
    End Function

    ''' <summary>
    ''' Cleans the state of the object so it can be reused for another run.
    ''' </summary>
    Private Sub ResetState()
        ' Unlike InitializeRepository, this sets the collections to Nothing and also forgets the
        ' profile and preferences, so the repository has to be built again before any accessor is
        ' used.
        AllItems = Nothing
        _methods = Nothing
        _properties = Nothing
        _events = Nothing
        _modules = Nothing
        _interfaces = Nothing
        _variables = Nothing
        _constants = Nothing
        _structures = Nothing
        _enumerations = Nothing
        _declares = Nothing
        _delegates = Nothing
        _reservedItems = Nothing
        _namespaces = Nothing
        _extensionMethods = Nothing
        _attachedProperties = Nothing
        _excludedMembers = Nothing
        DocumentIncluder.ResetCache()
        _fileRegistry = New FileCodeModelCollection
        _memberResolver = Nothing
        _typeFilter = Nothing
        _projectProfile = Nothing
        _preferences = Nothing
        ' Consider not initialized.
        _isInitialized = False
    End Sub

#End Region

#Region "Repository accessors"

    ''' <summary>
    ''' Replaces every element collection with an empty one and clears the DocumentIncluder cache,
    ''' but keeps the profiles, the preferences and _isInitialized. After Release the repository
    ''' therefore still counts as initialized while its queries find nothing, and link lists already
    ''' cached on CodeMember2 objects are left as they are.
    ''' </summary>
    Friend Sub Release()
        With Me
            .AllItems = New CodeMemberCollection
            ._methods = New CodeMemberCollection
            ._properties = New CodeMemberCollection
            ._events = New CodeMemberCollection
            ._modules = New CodeMemberCollection
            ._interfaces = New CodeMemberCollection
            ._variables = New CodeMemberCollection
            ._constants = New CodeMemberCollection
            ._structures = New CodeMemberCollection
            ._enumerations = New CodeMemberCollection
            ._declares = New CodeMemberCollection
            ._delegates = New CodeMemberCollection
            ._reservedItems = New CodeMemberCollection
            ._namespaces = New CodeMemberCollection
            ._extensionMethods = New CodeMemberCollection
            ._attachedProperties = New CodeMemberCollection
            ._excludedMembers = New CodeMemberCollection
        End With
        DocumentIncluder.ResetCache()
    End Sub

    ''' <summary>
    ''' Returns the parent type of the specified member.
    ''' </summary>
    ''' <param name="member">The member to return the parent type for.</param>
    ''' <returns>Collection with the parent class, interface or structure, or an empty collection.</returns>
    Friend Function GetParentEntries(ByVal member As CodeMember2) As EntryCollection
        ' The result is cached on the member only when the parent is found in AllItems. When the
        ' parent is missing, an empty collection is returned and the lookup runs again on the next
        ' call. A found parent that is not a class, interface or structure yields an empty
        ' collection that is cached.
        If member.ParentLinks IsNot Nothing Then
            Return member.ParentLinks
        End If
        Dim result As New EntryCollection
        Dim parent As CodeMember2 = Nothing
        ' ParentFullName is normalized by TopicNameResolver before the lookup, because AllItems is
        ' keyed by cref ids rather than by raw code-model names.
        If AllItems.TryGetByCrefId(TopicNameResolver.NormalizeElementName(member.ParentFullName, member.IsVisualBasic), parent) Then
            If TypeOf parent Is ClassElement OrElse TypeOf parent Is InterfaceElement OrElse TypeOf parent Is StructureDocElement Then
                result.AddWithKey(New DocReference(parent, parent.Name, member), parent.UniqueCrefId)
            End If
            member.ParentLinks = result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns the linked text of the base type.
    ''' </summary>
    ''' <param name="fullTypeName">The name (cref if external) of the base type.</param>
    ''' <param name="isExternal">Specifies whether the base type is external.</param>
    ''' <returns>The base data type</returns>
    Private Function ResolveBaseTypeString(ByVal fullTypeName As String, ByVal isExternal As Boolean) As String
        ' The label is the part after the last dot and the cref is the normalized full name with a
        ' T: prefix, so Lib.Shapes.Circle gives the label Circle and the cref T:Lib.Shapes.Circle.
        ' A name without a dot is used whole as the label. TextConverter then produces the linked
        ' text that follows the inherited-from or defined-by marker.
        Dim baseType As String = fullTypeName
        Dim posDot As Integer = baseType.LastIndexOf("."c)
        If posDot >= 0 Then
            baseType = baseType.Substring(posDot + 1)
        End If
        Dim codeElementInfo As New DocReference(Me)
        codeElementInfo.Label = baseType
        codeElementInfo.CrefName = "T:" & TopicNameResolver.NormalizeElementName(fullTypeName, isExternal)
        Return TextConverter.ConvertItem(codeElementInfo)
    End Function

    ''' <summary>
    ''' Rejects an inherited entry when the holder type has an undocumented member of the same name,
    ''' looked up in _excludedMembers under FullName plus a dot plus the label; holder
    ''' Lib.Shapes.Circle with label Area gives the key Lib.Shapes.Circle.Area. Otherwise the
    ''' profile's type filter decides, seeing the entry together with its new holder.
    ''' </summary>
    Private Function ShouldAdd(ByVal holderInfo As DocReference, ByVal holderClass As CodeMember2) As Boolean
        Dim defCrefId As String = holderClass.FullName
        defCrefId = defCrefId & "." & holderInfo.Label

        If _excludedMembers.ContainsCrefId(defCrefId) Then
            ' Skip the member if it was found but is not documented.
            Return False
        End If

        ' Skip the member if it would not be included in documentation.
        Return _typeFilter.MatchesMember(holderInfo, holderClass)
    End Function

    ''' <summary>
    ''' Builds the property list shown for a class, interface or structure and caches it in
    ''' PropertyLinks; other kinds get an empty list that is also cached. Own properties come first
    ''' and are keyed by name, so inherited entries with the same name cannot replace them. With
    ''' showInherited, inherited properties are added either from external base types through the
    ''' member resolver or, recursively, from base types found in the repository.
    ''' </summary>
    Friend Function GetPropertyMembers(ByVal member As CodeMember2) As EntryCollection
        If member.PropertyLinks IsNot Nothing Then
            Return member.PropertyLinks
        End If

        Dim existing As DocReference = Nothing
        Dim result As New EntryCollection
        If TypeOf member Is ClassElement OrElse TypeOf member Is InterfaceElement OrElse TypeOf member Is StructureDocElement Then
            Dim baseMember As CodeMember2
            Dim superClassCrefId As String
            Dim inherited As EntryCollection
            Dim key As String
            Dim ownEntry As DocReference
            Dim fullName As String = member.FullName
            ' Own properties are matched by ParentFullName and the first one met for a name wins;
            ' the others with that name are reached through its overload set.
            For Each child As CodeMember2 In _properties
                If child.ParentFullName.Equals(fullName) Then
                    Dim name As String = child.Name
                    If Not result.ContainsKey(name) Then
                        result.AddWithKey(New DocReference(child, name, member), name)
                    End If
                End If
            Next
            If ProjectProfile.showInherited Then
                baseMember = member
                ' No base type in the repository means the base lies outside the analysed
                ' projects, so its properties are read through MemberResolverInstance using the
                ' super class cref.
                If member.BaseTypeCodeMembers.Count <= 0 Then
                    superClassCrefId = baseMember.SuperClassCrefId
                    inherited = MemberResolverInstance.GetPropertyNodes(superClassCrefId)
                    For Each entry As DocReference In inherited
                        If ShouldAdd(entry, member) Then
                            ' A new name is added as inherited. Before the rewrite,
                            ' entry.Qualifier holds the declaring type's full name, which
                            ' ResolveBaseTypeString turns into the link after the inherited-from
                            ' marker. Overloads are rewritten the same way, and the IndexOf check
                            ' stops a qualifier that already carries the marker from receiving it
                            ' a second time.
                            If Not result.TryGetValue(entry.Label, existing) Then
                                result.AddWithKey(entry, entry.Label)
                                entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Qualifier, False)
                                If entry.ExternalInfo IsNot Nothing Then
                                    For Each overload As DocReference In entry.ExternalInfo.OverloadedList
                                        If overload.Qualifier.IndexOf("$TEXT-INHERITED-FROM$ ") < 0 Then
                                            overload.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(overload.Qualifier, False)
                                        End If
                                    Next
                                End If
                            ElseIf existing.Target IsNot Nothing Then
                                ' The name already belongs to an own property, so the external
                                ' versions become overloads of it instead of separate entries. An
                                ' own property without an overload set first gets one, holding its
                                ' own entry keyed by lower-case name plus parameter list. The
                                ' external entry and its overloads are then passed to
                                ' RegisterLink, and a set still holding a single entry is emptied
                                ' again, since one entry is not an overload list.
                                If GetOverloadSet(existing.Target).Count = 0 Then
                                    ownEntry = New DocReference(existing.Target, existing.Target.GetOneLineDeclaration(), member)
                                    key = existing.Target.Name.ToLower()
                                    Select Case True
                                        Case TypeOf existing.Target Is MethodMember
                                            key &= DirectCast(existing.Target, MethodMember).GetParamList()
                                        Case TypeOf existing.Target Is PropertyDocumenter
                                            key &= DirectCast(existing.Target, PropertyDocumenter).GetParamList()
                                    End Select
                                    existing.Target.OverloadLinks.AddWithKey(ownEntry, key)
                                End If
                                existing.Target.RegisterLink(entry)
                                For Each overload As DocReference In entry.ExternalInfo.OverloadedList
                                    existing.Target.RegisterLink(overload)
                                Next
                                If existing.Target.OverloadLinks.Count = 1 Then
                                    existing.Target.OverloadLinks = New EntryCollection()
                                End If
                            End If
                        End If
                    Next
                Else
                    ' For base types in the repository, their built lists are reused; those lists
                    ' already include the bases' own inherited entries, so deeper levels arrive
                    ' through the recursion. A Clone of each cached list is walked: names already
                    ' present are skipped, private targets are dropped, and entries without a
                    ' Target, which a base took from external types, are added with their
                    ' qualifier kept.
                    For Each baseType As CodeMember2 In member.BaseTypeCodeMembers
                        ' If there are more levels of base types, the call is recursive.
                        inherited = GetPropertyMembers(baseType).Clone()
                        For Each entry As DocReference In inherited
                            If Not result.ContainsKey(entry.Label) AndAlso ShouldAdd(entry, member) Then
                                If entry.Target Is Nothing Then
                                    result.AddWithKey(entry, entry.Label)
                                ElseIf entry.Target.Accessibility <> EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                                    result.AddWithKey(entry, entry.Label)
                                    ' Only entries with a repository Target get a new qualifier,
                                    ' naming the type that declares them.
                                    entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                                End If
                            End If
                        Next
                    Next
                End If
            End If
            member.PropertyLinks = result
            Return result
        End If
        member.PropertyLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Lists the attached-property helpers created by AddPropertyHelpers whose parent is this type,
    ''' one per name, and caches the list in AttachedPropertyLinks; nothing is inherited here.
    ''' </summary>
    Friend Function GetAttachedPropertyMembers(ByVal member As CodeMember2) As EntryCollection
        If member.AttachedPropertyLinks IsNot Nothing Then
            Return member.AttachedPropertyLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.AttachedPropertyLinks = result
            Return result
        End If
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _attachedProperties
            If child.ParentFullName.Equals(fullName) Then
                Dim name As String = child.Name
                If Not result.ContainsKey(name) Then
                    result.AddWithKey(New DocReference(child, name, member), name)
                End If
            End If
        Next
        member.AttachedPropertyLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Method counterpart of GetPropertyMembers, cached in MethodLinks: own methods except
    ''' constructors, then the type's Declare statements, then inherited methods under the same
    ''' rules. Because methods and Declares share one name key, a Declare named like a method of the
    ''' same type is left out.
    ''' </summary>
    Friend Function GetMethodMembers(ByVal member As CodeMember2) As EntryCollection
        If member.MethodLinks IsNot Nothing Then
            Return member.MethodLinks
        End If

        Dim existing As DocReference = Nothing
        Dim result As New EntryCollection
        If TypeOf member Is ClassElement OrElse TypeOf member Is InterfaceElement OrElse TypeOf member Is StructureDocElement Then
            Dim baseMember As CodeMember2
            Dim superClassCrefId As String
            Dim inherited As EntryCollection
            Dim key As String
            Dim ownEntry As DocReference
            Dim fullName As String = member.FullName
            Dim name As String
            For Each child As CodeMember2 In _methods
                ' Constructors are left out here; GetConstructorMembers lists them.
                If DirectCast(child, MethodMember).FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor AndAlso child.ParentFullName = fullName Then
                    name = child.Name
                    If Not result.ContainsKey(name) Then
                        result.AddWithKey(New DocReference(child, name, member), name)
                    End If
                End If
            Next
            ' Declare statements are kept in _declares, not in _methods, so they are merged here
            ' under the same name key.
            For Each child As CodeMember2 In _declares
                If child.ParentFullName.Equals(fullName) Then
                    name = child.Name
                    If Not result.ContainsKey(name) Then
                        result.AddWithKey(New DocReference(child, name, member), name)
                    End If
                End If
            Next
            If ProjectProfile.showInherited Then
                baseMember = member
                If member.BaseTypeCodeMembers.Count <= 0 Then
                    superClassCrefId = baseMember.SuperClassCrefId
                    inherited = MemberResolverInstance.GetMethodNodes(superClassCrefId)
                    For Each entry As DocReference In inherited
                        If ShouldAdd(entry, member) Then
                            If Not result.TryGetValue(entry.Label, existing) Then
                                result.AddWithKey(entry, entry.Label)
                                entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Qualifier, False)
                                If entry.ExternalInfo IsNot Nothing Then
                                    For Each overload As DocReference In entry.ExternalInfo.OverloadedList
                                        If overload.Qualifier.IndexOf("$TEXT-INHERITED-FROM$ ") < 0 Then
                                            overload.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(overload.Qualifier, False)
                                        End If
                                    Next
                                End If
                            ElseIf existing.Target IsNot Nothing Then
                                ' Same overload merging as in GetPropertyMembers, applied to
                                ' methods.
                                If GetOverloadSet(existing.Target).Count = 0 Then
                                    ownEntry = New DocReference(existing.Target, existing.Target.GetOneLineDeclaration(), member)
                                    key = existing.Target.Name.ToLower()
                                    Select Case True
                                        Case TypeOf existing.Target Is MethodMember
                                            key &= DirectCast(existing.Target, MethodMember).GetParamList()
                                        Case TypeOf existing.Target Is PropertyDocumenter
                                            key &= DirectCast(existing.Target, PropertyDocumenter).GetParamList()
                                    End Select
                                    existing.Target.OverloadLinks.AddWithKey(ownEntry, key)
                                End If
                                existing.Target.RegisterLink(entry)
                                For Each overload As DocReference In entry.ExternalInfo.OverloadedList
                                    existing.Target.RegisterLink(overload)
                                Next
                                If existing.Target.OverloadLinks.Count = 1 Then
                                    existing.Target.OverloadLinks = New EntryCollection()
                                End If
                            End If
                        End If
                    Next
                Else
                    ' Recursion through GetMethodMembers means each base's cached list already
                    ' holds its own inherited methods. Private ones are skipped with Continue For,
                    ' and external ones without a Target are taken as they are.
                    For Each baseType As CodeMember2 In member.BaseTypeCodeMembers
                        inherited = GetMethodMembers(baseType).Clone()
                        For Each entry As DocReference In inherited
                            If Not result.ContainsKey(entry.Label) AndAlso ShouldAdd(entry, member) Then
                                If entry.Target IsNot Nothing Then
                                    If entry.Target.Accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                                        Continue For
                                    End If
                                    result.AddWithKey(entry, entry.Label)
                                    entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                                Else
                                    result.AddWithKey(entry, entry.Label)
                                End If
                            End If
                        Next
                    Next
                End If
            End If
            member.MethodLinks = result
            Return result
        End If
        member.MethodLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Own constructors are keyed by the short name of the declaring type, so a type with several
    ''' constructors shows only the first one met; the rest are reached through its overload set.
    ''' For ParentFullName Lib.Shapes.Circle the key is Circle, while a ParentFullName without a dot
    ''' adds nothing. An error on one method is swallowed and the scan goes on.
    ''' </summary>
    Friend Function GetConstructorMembers(ByVal member As CodeMember2) As EntryCollection
        If member.ConstructorLinks IsNot Nothing Then
            Return member.ConstructorLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.ConstructorLinks = result
            Return result
        End If
        Dim baseType As CodeMember2 = Nothing
        Dim inherited As EntryCollection
        Dim label As String
        Dim fullName As String = member.FullName
        For Each method As MethodMember In _methods
            Try
                If method.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor AndAlso method.ParentFullName = fullName Then
                    Dim key As String
                    Dim shortName As String = method.ParentFullName
                    Dim posDot As Integer = shortName.LastIndexOf("."c)
                    If posDot >= 0 Then
                        shortName = shortName.Substring(posDot + 1)
                        key = shortName
                        If Not result.ContainsKey(key) Then
                            result.AddWithKey(New DocReference(method, key, member), key)
                        End If
                    End If
                End If
            Catch
            End Try
        Next
        ' With showInherited only the base type at index 1 of BaseTypeCodeMembers is used, and its
        ' non-private constructors are relabelled with this type's name. When that label equals
        ' the key of an own constructor, TryAdd keeps the own one.
        If ProjectProfile.showInherited Then
            If member.BaseTypeCodeMembers.Count > 0 Then
                baseType = member.BaseTypeCodeMembers(1)
            End If
            If baseType IsNot Nothing Then
                inherited = GetConstructorMembers(baseType).Clone()
                For Each entry As DocReference In inherited
                    If ShouldAdd(entry, member) AndAlso entry.Target IsNot Nothing AndAlso entry.Target.Accessibility <> EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                        label = entry.Label
                        label = member.Name
                        entry.Label = label
                        result.TryAdd(entry, label)
                        entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                    End If
                Next
            End If
        End If
        member.ConstructorLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Collects the extension methods that apply to a type and caches them in ExtensionMethodLinks.
    ''' Repository extension methods come first when the type is assignable to their extended type,
    ''' each qualified with the type that defines it. External ones from MemberResolverInstance
    ''' follow; one whose label is already present is added to that entry's external overload list
    ''' and the entry is marked as overloaded. If that entry has no ExternalInfo, the failure is
    ''' caught and the method is skipped.
    ''' </summary>
    Friend Function GetExtensionMethodMembers(ByVal member As CodeMember2) As EntryCollection
        Dim existing As DocReference = Nothing
        If member.ExtensionMethodLinks IsNot Nothing Then
            Return member.ExtensionMethodLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.ExtensionMethodLinks = result
            Return result
        End If
        Dim entry As DocReference
        For Each method As MethodMember In _extensionMethods
            If IsExtensionFor(method, member) Then
                Dim name As String = method.Name
                Dim methodEntry As New DocReference(method, name, member)
                methodEntry.Qualifier = "$TEXT-DEFINED-BY$ " & ResolveBaseTypeString(method.ParentFullName, method.IsVisualBasic)
                result.TryAdd(methodEntry, name)
            End If
        Next
        Dim extensionMethods As System.Reflection.MethodInfo() = MemberResolverInstance.ExtensionMethods
        For Each info As System.Reflection.MethodInfo In extensionMethods
            Try
                If IsExternalExtensionFor(info, member) Then
                    entry = MemberResolverInstance.CreateMethodDescriptor(info)
                    If Not result.TryGetValue(entry.Label, existing) Then
                        result.AddWithKey(entry, entry.Label)
                    Else
                        existing.ExternalInfo.OverloadedList.AddWithKey(entry, entry.ExternalInfo.ShortNameWithParams)
                        existing.ExternalInfo.IsOverloaded = True
                    End If
                    ' The qualifier is set after the entry has been stored, so it also applies to
                    ' entries placed in another entry's overload list. Until this line Qualifier
                    ' holds the declaring type name, which ResolveBaseTypeString reads.
                    entry.Qualifier = "$TEXT-DEFINED-BY$ " & ResolveBaseTypeString(entry.Qualifier, False)
                End If
            Catch
            End Try
        Next
        member.ExtensionMethodLinks = result
        Return result
    End Function

    Private Function IsExtensionFor(ByVal method As MethodMember, ByVal member As CodeMember2) As Boolean
        ' Uses the parameter at index 1 of GetParamCollection as the extended type, while
        ' IsExternalExtensionFor reads index 0 of the reflection parameter array.
        Dim typeName As String = method.GetParamCollection()(1).TypeRef.FullName
        Return IsAssignableTo(member, typeName)
    End Function

    Private Function IsExternalExtensionFor(ByVal info As System.Reflection.MethodInfo, ByVal member As CodeMember2) As Boolean
        Dim typeName As String = MemberResolverInstance.GetTypeKey(info.GetParameters()(0).ParameterType)
        Return IsAssignableTo(member, typeName)
    End Function

    ''' <summary>
    ''' Recursive check whether the member equals typeName or derives from or implements it. A class
    ''' follows its base type through _modules and an interface its inherited interfaces through
    ''' _interfaces; classes and structures then follow their implemented interfaces through
    ''' _interfaces. Names not found in the repository go to
    ''' MemberResolverInstance.IsTypeAssignable. Example: for an extension on IShape, Circle's base
    ''' Shape is found in _modules, Shape's interface IShape in _interfaces, and its cref id equals
    ''' typeName, so the result is True.
    ''' </summary>
    Private Function IsAssignableTo(ByVal member As CodeMember2, ByVal typeName As String) As Boolean
        Dim baseFound As CodeMember2 = Nothing
        Dim interfaceFound As CodeMember2 = Nothing
        Dim lookup As CodeMemberCollection = Nothing
        Dim classElement As ClassElement = Nothing
        Dim structElement As StructureDocElement = Nothing
        Dim interfaceElement As InterfaceElement = Nothing
        If TypeOf member Is ClassElement Then
            classElement = DirectCast(member, ClassElement)
        ElseIf TypeOf member Is StructureDocElement Then
            structElement = DirectCast(member, StructureDocElement)
        ElseIf TypeOf member Is InterfaceElement Then
            interfaceElement = DirectCast(member, InterfaceElement)
        End If
        If member.UniqueCrefId = typeName Then
            Return True
        End If
        ' A structure adds nothing in this step: baseTypes stays empty, so the lookup collection,
        ' which is still Nothing, is never read.
        Dim baseTypes As New TypeArgumentList
        If classElement IsNot Nothing Then
            baseTypes.Add(classElement.BaseType)
            lookup = _modules
        ElseIf interfaceElement IsNot Nothing Then
            baseTypes = interfaceElement.GetInherits()
            lookup = _interfaces
        End If
        For Each baseType As TypeReference In baseTypes
            If Not lookup.TryGetByCrefId(baseType.FullName, baseFound) Then
                If MemberResolverInstance.IsTypeAssignable(baseType.FullName, typeName) Then
                    Return True
                End If
            ElseIf IsAssignableTo(baseFound, typeName) Then
                Return True
            End If
        Next
        Dim interfaces As TypeArgumentList = Nothing
        If classElement Is Nothing Then
            If structElement IsNot Nothing Then
                interfaces = structElement.ImplementedInterfaces
            End If
        Else
            interfaces = classElement.ImplementedInterfaces
        End If
        ' An interface, and a structure without implemented interfaces, ends here once its bases
        ' have been checked.
        If interfaces Is Nothing Then
            Return False
        End If
        For Each implemented As TypeReference In interfaces
            If _interfaces.TryGetByCrefId(implemented.FullName, interfaceFound) Then
                If IsAssignableTo(interfaceFound, typeName) Then
                    Return True
                End If
            ElseIf MemberResolverInstance.IsTypeAssignable(implemented.FullName, typeName) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Builds the overload list of a method, Declare or property and caches it in OverloadLinks;
    ''' other kinds get an empty list that is also cached. Entries are keyed by the lower-case name
    ''' plus the parameter list. Same-named members of the same kind with the same FullName come
    ''' first; with showInherited, non-private same-named members of base types follow with an
    ''' inherited qualifier. An exception ends the work and the partial list is returned without
    ''' being cached, so the next call builds it again.
    ''' </summary>
    Friend Function GetOverloadSet(ByVal member As CodeMember2) As EntryCollection
        Dim result As EntryCollection = Nothing
        Try
            If member.OverloadLinks IsNot Nothing Then
                Return member.OverloadLinks
            End If
            result = New EntryCollection
            If Not TypeOf member Is MethodMember AndAlso Not TypeOf member Is MethodDocumentation AndAlso Not TypeOf member Is PropertyDocumenter Then
                member.OverloadLinks = result
                Return result
            End If
            Dim key As String
            Dim entry As DocReference
            Dim candidates As CodeMemberCollection
            Dim lowerName As String
            ' parent is the declaring type, looked up by cref. If it is not found, IsSubclassOf
            ' below throws and the inner Catch skips only the inherited part.
            Dim parent As CodeMember2 = TopicNameResolver.FindCrefByKey(member.ParentCrefId, Me)
            candidates = FindSameNamedElements(member)
            For Each other As CodeMember2 In candidates
                entry = New DocReference(other, other.GetOneLineDeclaration(), member)
                key = other.Name.ToLower()
                Select Case True
                    Case TypeOf other Is MethodMember
                        key &= DirectCast(other, MethodMember).GetParamList()
                    Case TypeOf other Is PropertyDocumenter
                        key &= DirectCast(other, PropertyDocumenter).GetParamList()
                    Case TypeOf other Is MethodDocumentation
                        key &= DirectCast(other, MethodDocumentation).GetParamList()
                End Select
                result.AddWithKey(entry, key)
            Next
            Try
                ' Inherited candidates are taken from the whole collection of the member's kind,
                ' matching names without case and keeping those whose declaring type the parent
                ' derives from; TryAdd keeps an entry already stored under the same key.
                If ProjectProfile.showInherited Then
                    Select Case True
                        Case TypeOf member Is MethodMember
                            candidates = _methods
                        Case TypeOf member Is PropertyDocumenter
                            candidates = _properties
                        Case TypeOf member Is MethodDocumentation
                            candidates = _declares
                    End Select
                    lowerName = member.Name.ToLower()
                    For Each other As CodeMember2 In candidates
                        If other.Name.ToLower() = lowerName Then
                            If other.Accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                                Continue For
                            End If
                            If parent.IsSubclassOf(other.ParentFullName) Then
                                entry = New DocReference(other, other.GetOneLineDeclaration(), member)
                                entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(other.ParentFullName, other.IsVisualBasic)
                                key = other.Name.ToLower()
                                Select Case True
                                    Case TypeOf other Is MethodMember
                                        key &= DirectCast(other, MethodMember).GetParamList()
                                    Case TypeOf other Is PropertyDocumenter
                                        key &= DirectCast(other, PropertyDocumenter).GetParamList()
                                    Case TypeOf other Is MethodDocumentation
                                        key &= DirectCast(other, MethodDocumentation).GetParamList()
                                End Select
                                result.TryAdd(entry, key)
                            End If
                        End If
                    Next
                End If
            Catch
            End Try
            ' Once anything was found, the member itself is added last under its own key and
            ' replaces an entry with the same key. An override with the same parameters as its
            ' single base version therefore leaves just one entry.
            If result.Count > 0 Then
                entry = New DocReference(member, member.GetOneLineDeclaration(), member)
                key = member.Name.ToLower()
                Select Case True
                    Case TypeOf member Is MethodMember
                        key &= DirectCast(member, MethodMember).GetParamList()
                    Case TypeOf member Is PropertyDocumenter
                        key &= DirectCast(member, PropertyDocumenter).GetParamList()
                    Case TypeOf member Is MethodDocumentation
                        key &= DirectCast(member, MethodDocumentation).GetParamList()
                End Select
                result.Remove(key)
                result.AddWithKey(entry, key)
            End If
            ' A list of one entry is not an overload set, so an override like that, or a lone
            ' method, ends with an empty cached result. Foo(Integer) and Foo(String) in one class
            ' give two entries, keyed foo plus each parameter list.
            If result.Count = 1 Then
                result = New EntryCollection()
            End If
            member.OverloadLinks = result
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Own events of a type keyed by name, then, with showInherited, events of external bases from
    ''' MemberResolverInstance or of repository base types by recursion; the list is cached in
    ''' EventLinks. Unlike properties and methods, inherited events are not passed through
    ''' ShouldAdd, so neither _excludedMembers nor the type filter is consulted for them.
    ''' </summary>
    Friend Function GetEventMembers(ByVal member As CodeMember2) As EntryCollection
        If member.EventLinks IsNot Nothing Then
            Return member.EventLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.EventLinks = result
            Return result
        End If
        Dim inherited As EntryCollection
        Dim baseMember As CodeMember2
        Dim superClassCrefId As String
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _events
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        If ProjectProfile.showInherited Then
            baseMember = member
            If member.BaseTypeCodeMembers.Count <= 0 Then
                superClassCrefId = baseMember.SuperClassCrefId
                inherited = MemberResolverInstance.GetEventNodes(superClassCrefId)
                For Each entry As DocReference In inherited
                    ' TryAdd returns False for a name already present, and only entries that were
                    ' actually added get the inherited qualifier.
                    If result.TryAdd(entry, entry.Label) Then
                        entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Qualifier, False)
                    End If
                Next
            Else
                For Each baseType As CodeMember2 In member.BaseTypeCodeMembers
                    inherited = GetEventMembers(baseType).Clone()
                    For Each entry As DocReference In inherited
                        If Not result.ContainsKey(entry.Label) Then
                            If entry.Target IsNot Nothing Then
                                If entry.Target.Accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                                    Continue For
                                End If
                                result.AddWithKey(entry, entry.Label)
                                entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                            Else
                                result.AddWithKey(entry, entry.Label)
                            End If
                        End If
                    Next
                Next
            End If
        End If
        member.EventLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Direct child namespaces of the given element, matched by ParentFullName and cached in
    ''' NamespaceLinks. No kind check is made, so any element can be asked.
    ''' </summary>
    Friend Function GetNamespaceChildren(ByVal member As CodeMember2) As EntryCollection
        If member.NamespaceLinks IsNot Nothing Then
            Return member.NamespaceLinks
        End If
        Dim result As New EntryCollection
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _namespaces
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.NamespaceLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Classes declared directly in a type or namespace, cached in ClassLinks. VB Module elements
    ''' are excluded in both branches, since GetNamespaceModules lists them. With showFormsSeparate
    ''' on, Windows Forms classes are left out too, because GetFormMembers lists them.
    ''' </summary>
    Friend Function GetModuleMembers(ByVal member As CodeMember2) As EntryCollection
        If member.ClassLinks IsNot Nothing Then
            Return member.ClassLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.ClassLinks = result
            Return result
        End If
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _modules
            If Not result.ContainsKey(child.Name) AndAlso child.ParentFullName.Equals(fullName) Then
                If ProjectProfile.showFormsSeparate Then
                    If Not child.IsWinFormClass() And child.ElementKind <> EnvDTE.vsCMElement.vsCMElementModule Then
                        result.AddWithKey(New DocReference(child, member), child.Name)
                    End If
                Else
                    If child.ElementKind = EnvDTE.vsCMElement.vsCMElementModule Then
                        Continue For
                    End If
                    result.AddWithKey(New DocReference(child, member), child.Name)
                End If
            End If
        Next
        member.ClassLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Builds the chain of ancestors of a class from the farthest known one down to the direct
    ''' base, cached in BaseClassLinks. A base found in the repository adds its own chain by
    ''' recursion and then itself, keyed by full name; a base found only among the resolver's types
    ''' gets its chain from BuildInheritedMembers. For C : B : A, with A's base outside the
    ''' projects, A's list comes from reflection, B's is that list plus A, and C's is B's list plus
    ''' B.
    ''' </summary>
    Friend Function GetBaseClassMembers(ByVal member As CodeMember2) As EntryCollection
        Dim foundType As Type = Nothing
        If member.BaseClassLinks IsNot Nothing Then
            Return member.BaseClassLinks
        End If
        Dim classElement As ClassElement
        Dim baseClass As ClassElement
        Dim result As New EntryCollection
        If member.ElementKind = EnvDTE.vsCMElement.vsCMElementClass Then
            classElement = DirectCast(member, ClassElement)
            Try
                baseClass = classElement.GetBaseTypeDeclaration()
                If baseClass IsNot Nothing Then
                    result = GetBaseClassMembers(baseClass).Clone()
                    Dim baseEntry As New DocReference(Me)
                    baseEntry.CrefName = baseClass.UniqueCrefId
                    baseEntry.Label = TopicNameResolver.ConvertVbGenericSyntax(baseClass.FullName, baseClass.IsVisualBasic)
                    result.AddWithKey(baseEntry, baseClass.FullName)
                ElseIf MemberResolverInstance.AllTypes.TryGetType(TopicNameResolver.NormalizeElementName(classElement.BaseFullName, classElement.IsVisualBasic), foundType) Then
                    result = ProjectTypeCollector.BuildInheritedMembers(foundType, Me)
                End If
            Catch
            End Try
        End If
        member.BaseClassLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Direct subclasses only: classes whose normalized base name equals this class's normalized
    ''' full name, keyed by full name and labelled with generic syntax converted for display. A
    ''' non-class gets an empty list that is not cached, and a candidate whose base name cannot be
    ''' read is skipped.
    ''' </summary>
    Friend Function GetDerivedClasses(ByVal member As CodeMember2) As EntryCollection
        If member.DerivedClassLinks IsNot Nothing Then
            Return member.DerivedClassLinks
        End If
        Dim fullName As String
        Dim baseName As String
        Dim result As New EntryCollection
        If member.ElementKind <> EnvDTE.vsCMElement.vsCMElementClass Then
            Return result
        End If
        fullName = member.FullName
        fullName = TopicNameResolver.NormalizeElementName(fullName, member.IsVisualBasic)
        For Each candidate As ClassElement In _modules
            If candidate.ElementKind = EnvDTE.vsCMElement.vsCMElementClass Then
                Try
                    baseName = candidate.BaseFullName
                    baseName = TopicNameResolver.NormalizeElementName(baseName, candidate.IsVisualBasic)
                    If baseName.Equals(fullName) Then
                        result.TryAdd(New DocReference(candidate, TopicNameResolver.ConvertVbGenericSyntax(candidate.FullName, candidate.IsVisualBasic), member), candidate.FullName)
                    End If
                Catch
                End Try
            End If
        Next
        member.DerivedClassLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Windows Forms classes directly inside a type or namespace, listed only when
    ''' showFormsSeparate is on; otherwise an empty list is returned without being cached.
    ''' </summary>
    Friend Function GetFormMembers(ByVal member As CodeMember2) As EntryCollection
        If member.FormLinks IsNot Nothing Then
            Return member.FormLinks
        End If
        Dim fullName As String
        Dim result As New EntryCollection
        If ProjectProfile.showFormsSeparate Then
            If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
                member.FormLinks = result
                Return result
            End If
            fullName = member.FullName
            For Each child As CodeMember2 In _modules
                If child.IsWinFormClass() And child.ParentFullName.Equals(fullName) Then
                    result.TryAdd(New DocReference(child, member), child.Name)
                End If
            Next
            member.FormLinks = result
            Return result
        End If
        Return result
    End Function

    ''' <summary>
    ''' VB Module elements declared directly in a namespace; any other element gets an empty cached
    ''' list.
    ''' </summary>
    Friend Function GetNamespaceModules(ByVal member As CodeMember2) As EntryCollection
        If member.ModuleLinks IsNot Nothing Then
            Return member.ModuleLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is NamespaceDocElement Then
            member.ModuleLinks = result
            Return result
        End If
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _modules
            If child.ParentFullName.Equals(fullName) Then
                If child.ElementKind <> EnvDTE.vsCMElement.vsCMElementModule Then
                    Continue For
                End If
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.ModuleLinks = result
        Return result
    End Function

    ''' <summary>
    ''' This function and the three after it list interfaces, structures, enumerations and delegates
    ''' declared directly inside a type or namespace in the same way: a match by ParentFullName, one
    ''' entry per name through TryAdd, and the list cached on the member.
    ''' </summary>
    Friend Function GetInterfaceMembers(ByVal member As CodeMember2) As EntryCollection
        If member.InterfaceLinks IsNot Nothing Then
            Return member.InterfaceLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.InterfaceLinks = result
            Return result
        End If
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _interfaces
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.InterfaceLinks = result
        Return result
    End Function

    Friend Function GetStructureMembers(ByVal member As CodeMember2) As EntryCollection
        If member.StructureLinks IsNot Nothing Then
            Return member.StructureLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.StructureLinks = result
            Return result
        End If
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _structures
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.StructureLinks = result
        Return result
    End Function

    Friend Function GetEnumerationMembers(ByVal member As CodeMember2) As EntryCollection
        If member.EnumLinks IsNot Nothing Then
            Return member.EnumLinks
        End If
        Dim fullName As String
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.EnumLinks = result
            Return result
        End If
        fullName = member.FullName
        For Each child As CodeMember2 In _enumerations
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.EnumLinks = result
        Return result
    End Function

    Friend Function GetDelegateMembers(ByVal member As CodeMember2) As EntryCollection
        If member.DelegateLinks IsNot Nothing Then
            Return member.DelegateLinks
        End If
        Dim fullName As String
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.DelegateLinks = result
            Return result
        End If
        fullName = member.FullName
        For Each child As CodeMember2 In _delegates
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        member.DelegateLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Own fields plus, with showInherited, the non-private fields of the base at index 1 of
    ''' BaseTypeCodeMembers, found by recursion and so already holding that base's inherited fields.
    ''' TryAdd keeps an own field over an inherited one of the same name, and only entries actually
    ''' added get the inherited qualifier.
    ''' </summary>
    Friend Function GetVariableMembers(ByVal member As CodeMember2) As EntryCollection
        If member.VariableLinks IsNot Nothing Then
            Return member.VariableLinks
        End If
        Dim baseType As CodeMember2 = Nothing
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.VariableLinks = result
            Return result
        End If
        Dim inherited As EntryCollection
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _variables
            If child.ParentFullName.Equals(fullName) Then
                result.TryAdd(New DocReference(child, member), child.Name)
            End If
        Next
        If ProjectProfile.showInherited Then
            If member.BaseTypeCodeMembers.Count > 0 Then
                baseType = member.BaseTypeCodeMembers(1)
            End If
            If baseType IsNot Nothing Then
                inherited = GetVariableMembers(baseType).Clone()
                For Each entry As DocReference In inherited
                    ' This empty branch is how private base fields are skipped.
                    If entry.Target.Accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate Then
                    ElseIf result.TryAdd(entry, entry.Label) Then
                        entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                    End If
                Next
            End If
        End If
        member.VariableLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Works like GetVariableMembers but also accepts enumerations as containers, since
    ''' GetCodeElementDetails stores enum items in _constants. Each entry also carries the
    ''' constant's cref name and the value computed by FieldDocElement.
    ''' </summary>
    Friend Function GetConstantMembers(ByVal member As CodeMember2) As EntryCollection
        If member.ConstantLinks IsNot Nothing Then
            Return member.ConstantLinks
        End If
        Dim result As New EntryCollection
        If Not TypeOf member Is ClassElement AndAlso Not TypeOf member Is InterfaceElement AndAlso Not TypeOf member Is NamespaceDocElement AndAlso Not TypeOf member Is EnumDocElement AndAlso Not TypeOf member Is StructureDocElement Then
            member.ConstantLinks = result
            Return result
        End If
        Dim baseType As CodeMember2 = Nothing
        Dim inherited As EntryCollection
        Dim fullName As String = member.FullName
        For Each child As CodeMember2 In _constants
            If child.ParentFullName.Equals(fullName) Then
                Dim constantEntry As New DocReference(child, member)
                constantEntry.ConstantName = constantEntry.CrefName
                constantEntry.ConstantValue = DirectCast(child, FieldDocElement).ComputedValue
                result.TryAdd(constantEntry, child.Name)
            End If
        Next
        If ProjectProfile.showInherited Then
            If member.BaseTypeCodeMembers.Count > 0 Then
                baseType = member.BaseTypeCodeMembers(1)
            End If
            If baseType IsNot Nothing Then
                inherited = GetConstantMembers(baseType).Clone()
                For Each entry As DocReference In inherited
                    If entry.Target.Accessibility <> EnvDTE.vsCMAccess.vsCMAccessPrivate AndAlso result.TryAdd(entry, entry.Label) Then
                        entry.Qualifier = "$TEXT-INHERITED-FROM$ " & ResolveBaseTypeString(entry.Target.ParentFullName, entry.Target.IsVisualBasic)
                    End If
                Next
            End If
        End If
        member.ConstantLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Fields and constants in one list: a Clone of the variable list with each constant appended
    ''' under its CrefName, skipping keys already present. The result is cached separately in
    ''' VariableAndConstantLinks.
    ''' </summary>
    Friend Function GetCombinedMembers(ByVal member As CodeMember2) As EntryCollection
        If member.VariableAndConstantLinks IsNot Nothing Then
            Return member.VariableAndConstantLinks
        End If
        Dim result As EntryCollection = GetVariableMembers(member).Clone()
        For Each entry As DocReference In GetConstantMembers(member)
            result.TryAdd(entry, entry.CrefName)
        Next
        member.VariableAndConstantLinks = result
        Return result
    End Function

    ''' <summary>
    ''' Runs after all files are read. Each collected field first tries to resolve itself as a
    ''' dependency property; a field that then has accessors and is not a property candidate is
    ''' wrapped in a helper element, the C# form for non-VB code and the VB form otherwise, and is
    ''' inserted as an attached property.
    ''' </summary>
    Private Sub AddPropertyHelpers()
        Dim variable As VariableElement
        Dim PropertySemanticHelper As IAttachedPropertyElement
        For Each variable In _variables
            variable.TryResolveDependencyProperty()
            If variable.HasAccessors AndAlso Not variable.IsPropertyCandidate Then
                If Not variable.IsVisualBasic Then
                    PropertySemanticHelper = New PropertyCodeElement(Me, variable)
                Else
                    PropertySemanticHelper = New PropertyElement(Me, variable)
                End If
                InsertPropertySemanticHelper(PropertySemanticHelper)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes forms and their members when forms are not documented.
    ''' </summary>
    Private Sub RemoveForms()
        Dim forms As CodeMemberCollection
        ' Acts only when the profile excludes forms. Forms are gathered into a separate list
        ' first, because removing them from _modules while enumerating it would change the
        ' collection being iterated.
        If Not ProjectProfile.comForm Then
            forms = New CodeMemberCollection
            For Each item As CodeMember2 In _modules
                If item.IsWinFormClass() Then
                    forms.Add(item)
                End If
            Next
            For Each form As CodeMember2 In forms
                RemoveForm(form)
            Next
        End If
    End Sub

    Private Sub RemoveForm(ByVal forml As CodeMember2)
        ' Removes the form from _modules and AllItems and then its members from the collections
        ' named in RemoveFormMembers; types nested in the form are not in those collections. A
        ' form without a cref id stays in place.
        Dim formlUnique As String = forml.UniqueCrefId
        If formlUnique IsNot Nothing Then
            _modules.RemoveByCrefId(formlUnique)
            AllItems.RemoveByCrefId(formlUnique)
            RemoveFormMembers(forml.FullName)
        End If
    End Sub

    Private Sub RemoveFormMembers(ByVal parentFullName As String)
        RemoveChildrenOf(parentFullName, _methods)
        RemoveChildrenOf(parentFullName, _properties)
        RemoveChildrenOf(parentFullName, _events)
        RemoveChildrenOf(parentFullName, _variables)
        RemoveChildrenOf(parentFullName, _constants)
        RemoveChildrenOf(parentFullName, _declares)
        RemoveChildrenOf(parentFullName, _extensionMethods)
        RemoveChildrenOf(parentFullName, _attachedProperties)
    End Sub

    Private Sub RemoveChildrenOf(ByVal parentFullName As String, ByVal members As CodeMemberCollection)
        ' Works in two passes: children matched by ParentFullName are collected into a separate
        ' list and then removed by cref id from the given collection and from AllItems. An item
        ' whose ParentFullName throws is skipped.
        Dim children As New CodeMemberCollection()
        Dim child As CodeMember2
        For Each child In members
            Try
                If child.ParentFullName.Equals(parentFullName) Then
                    children.Add(child)
                End If
            Catch
            End Try
        Next
        For Each child In children
            Dim uniqueCrefId As String = child.UniqueCrefId
            If uniqueCrefId IsNot Nothing Then
                members.RemoveByCrefId(uniqueCrefId)
                AllItems.RemoveByCrefId(uniqueCrefId)
            End If
        Next
    End Sub

    ' Updates the code elements of web site files after their code models were loaded.
    Private Sub FixCodeElementsEditPoints()
        ' For elements from web site files, loads the file's code model when needed, reattaches
        ' each element's MemberElement by matching its Prototype against keys built by
        ' LoopAllNestedCodeElements, and calls GetParamCollection. AllItems is walked by index
        ' from 1, and the elements of one file are handled in one inner run that stops at the
        ' first element from another file, so only consecutive elements share a load.
        Dim cleared As Boolean = False
        Dim index As Integer = 1
        While index <= AllItems.Count
            Dim element As CodeMember2 = AllItems(index)
            Dim projectItem As EnvDTE.ProjectItem = element.ContainingItem
            Try
                If TypeOf projectItem.Object Is VsWebSite.VSWebProjectItem Then
                    Dim codeModel As EnvDTE.FileCodeModel = DteProjectHelper.GetFileCodeModel(projectItem)
                    If codeModel Is Nothing Then
                        'try to load the file
                        Try
                            ' A file without a code model is loaded and awaited; cleared records
                            ' that windows were opened and must be closed below.
                            DirectCast(projectItem.Object, VsWebSite.VSWebProjectItem).Load()
                            DirectCast(projectItem.Object, VsWebSite.VSWebProjectItem).WaitUntilReady()
                            cleared = True
                            codeModel = projectItem.FileCodeModel
                        Catch
                        End Try
                    End If
                    If codeModel IsNot Nothing Then
                        Try
                            Dim dic As New Dictionary(Of String, EnvDTE.CodeElement)
                            LoopAllNestedCodeElements(codeModel.CodeElements, dic)
                            Dim i As Integer
                            ' Trace: items 1 to 3 come from web file A and item 4 from file B.
                            ' With index 1 the loop reaches i = 4, sees another file, steps i back
                            ' to 3 and exits; index becomes 3 and the step below moves on to 4. A
                            ' run that reaches the end leaves i at Count + 1, which ends the outer
                            ' loop.
                            For i = index To AllItems.Count
                                element = AllItems(i)
                                If element.ContainingItem IsNot projectItem Then
                                    'if not in the same file
                                    If i > index Then
                                        i -= 1
                                    End If
                                    Exit For
                                End If
                                Dim ce As EnvDTE.CodeElement = Nothing
                                ' Elements without a matching key keep their current
                                ' MemberElement.
                                If dic.TryGetValue(element.Prototype, ce) Then
                                    element.MemberElement = ce
                                End If
                                element.GetParamCollection()
                            Next
                            index = i
                        Catch
                        End Try
                    End If
                    ' Windows opened by the Load call are closed again, and cleared is reset so
                    ' the next file starts clean.
                    If cleared Then
                        cleared = False
                        DocumentWindowCloser.CloseProjectItemWindows(projectItem)
                    End If
                End If
            Catch
            End Try
            index += 1
        End While
    End Sub

    ''' <summary>
    ''' Fills elementsByKey with every element of the code model, going into the members of types.
    ''' Functions and properties are keyed by the Prototype string for flag value 64, which must
    ''' equal the text of element.Prototype for the lookup in FixCodeElementsEditPoints; other
    ''' elements are keyed by FullName. An element whose key cannot be read is skipped together with
    ''' its children, and a later element with the same key replaces the earlier one.
    ''' </summary>
    Private Sub LoopAllNestedCodeElements(ByVal codeElements As EnvDTE.CodeElements, ByVal elementsByKey As Dictionary(Of String, EnvDTE.CodeElement))
        Dim enumerator As System.Collections.IEnumerator
        Try
            enumerator = codeElements.GetEnumerator()
            While enumerator.MoveNext
                Dim element As EnvDTE.CodeElement
                element = DirectCast(enumerator.Current, EnvDTE.CodeElement)
                Dim Key As String
                Try
                    Select Case element.Kind
                        Case EnvDTE.vsCMElement.vsCMElementFunction
                            Key = DirectCast(element, EnvDTE.CodeFunction).Prototype(64)
                        Case EnvDTE.vsCMElement.vsCMElementProperty
                            Key = DirectCast(element, EnvDTE.CodeProperty).Prototype(64)
                        Case Else
                            Key = element.FullName
                    End Select
                Catch
                    Key = String.Empty
                End Try
                If Key.Length > 0 Then
                    elementsByKey(Key) = element
                    If element.IsCodeType Then
                        LoopAllNestedCodeElements(DirectCast(element, EnvDTE.CodeType).Members, elementsByKey)
                    End If
                End If
            End While
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reads every code file of the current profile. Each top-level element goes to
    ''' GetCodeElementDetails, and the namespace of the first top-level element outside a namespace
    ''' block is kept. After the files, a placeholder root namespace element is added, then
    ''' namespaces without children are dropped. A failure in one file or element is swallowed so
    ''' the rest still run.
    ''' </summary>
    Private Sub GetCodeElements4doc(ByVal dteApp As EnvDTE.DTE)
        Dim currentNamespace As EnvDTE.CodeNamespace = Nothing
        Dim projectName As String = ActiveProject.FullName
        For Each projectItem As EnvDTE.ProjectItem In ProjectProfile.comCodeFiles
            Try
                HelpSettings.ProgressDialog.SetStatus("Analysing - " & DteProjectHelper.GetProjectItemRelativePath(projectItem, projectName))

                Dim fileCodeModel As EnvDTE.FileCodeModel = DteProjectHelper.GetFileCodeModel(projectItem)
                Dim codeModelOpener As New DocumentWindowCloser
                Dim modelLoaded As Boolean = False
                ' A web site file may have no code model until it is loaded. For other items the
                ' cast throws, the Catch leaves fileCodeModel as Nothing, and the file is skipped.
                If fileCodeModel Is Nothing Then
                    Try
                        DirectCast(projectItem.Object, VsWebSite.VSWebProjectItem).Load()
                        DirectCast(projectItem.Object, VsWebSite.VSWebProjectItem).WaitUntilReady()
                        modelLoaded = True
                        fileCodeModel = projectItem.FileCodeModel
                    Catch
                    End Try
                End If

                If fileCodeModel IsNot Nothing Then
                    _fileRegistry.AddProjectItem(projectItem)

                    For Each vSCodeElement As EnvDTE.CodeElement In fileCodeModel.CodeElements
                        Try
                            GetCodeElementDetails(vSCodeElement, vSCodeElement)

                            ' Only elements outside any namespace block reach this branch, so
                            ' currentNamespace becomes the namespace those elements belong to, and
                            ' once it is not Nothing it is kept.
                            If currentNamespace Is Nothing And vSCodeElement.Kind <> EnvDTE.vsCMElement.vsCMElementNamespace Then
                                Dim codeElem As CodeMember2 = CodeMember2.CreateFor(vSCodeElement, vSCodeElement, Me, ProjectProfile, True)
                                currentNamespace = codeElem.Namespac
                            End If
                        Catch
                        End Try
                    Next
                End If
                ' Windows opened while reading the code model are closed through codeModelOpener,
                ' and a file loaded above also has all its windows closed.
                codeModelOpener.CloseItemWindows(projectItem, ActiveProject)
                If modelLoaded Then
                    DocumentWindowCloser.CloseProjectItemWindows(projectItem)
                End If
            Catch
            End Try
        Next
        Try
            ' When every top-level element sat inside a namespace block, a stub namespace is built
            ' from the last element in AllItems: the project's RootNamespace for VB and a blank
            ' name for C#. An ArgumentException while reading keeps the stub, any other failure
            ' drops it, and a stub that cannot get a project item and a language is dropped as
            ' well.
            If currentNamespace Is Nothing AndAlso ProjectProfile.comCodeFiles.Count > 0 Then
                Dim lastElement As CodeMember2 = Nothing
                currentNamespace = New StubCodeNamespace(dteApp)
                Try
                    lastElement = AllItems(AllItems.Count)
                    If lastElement.IsVisualBasic Then
                        currentNamespace.Name = CStr(lastElement.ContainingItem.ContainingProject.Properties.Item("RootNamespace").Value)
                    Else
                        currentNamespace.Name = ""
                    End If
                Catch exArgument As ArgumentException
                Catch exAnyOther As Exception
                    currentNamespace = Nothing
                End Try
                Try
                    DirectCast(currentNamespace, StubCodeNamespace).SetProjectItem(lastElement.ContainingItem)
                    If lastElement.IsVisualBasic Then
                        DirectCast(currentNamespace, StubCodeNamespace).SetLanguage(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
                    Else
                        DirectCast(currentNamespace, StubCodeNamespace).SetLanguage(EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp)
                    End If
                Catch
                    currentNamespace = Nothing
                End Try
            End If
            ' Make the namespace node.
            If currentNamespace IsNot Nothing Then
                ' The placeholder takes the profile's root namespace text as its comment, and
                ' HasComment is False when that text is blank after trimming.
                Dim rootNamespace As New NamespaceDocElement(Me, ProjectProfile)
                rootNamespace.MemberElement = DirectCast(currentNamespace, EnvDTE.CodeElement)
                rootNamespace.CommentLines = LineList.FromText(ProjectProfile.rootNamespaceText)
                rootNamespace.CommentFormat = ProjectProfile.rootNamespaceCommentStyle
                If ProjectProfile.rootNamespaceText.Trim.Length = 0 Then
                    rootNamespace.HasComment = False
                Else
                    rootNamespace.HasComment = True
                End If
                rootNamespace.IsPlaceholder = True
                Dim rootCrefId As String = rootNamespace.UniqueCrefId
                _namespaces.AddWithCrefId(rootNamespace, rootCrefId)
                AllItems.AddWithCrefId(rootNamespace, rootCrefId)
            End If
        Catch
        End Try
        Try
            ' Remove empty namespaces.
            Dim namespaceList As New CodeMemberCollection()
            Dim ns As NamespaceDocElement

            For Each ns In _namespaces
                namespaceList.Add(ns)
            Next

            For Each ns In namespaceList
                If ns.HasNoChildren() Then
                    Dim uniqueCrefId As String = ns.UniqueCrefId
                    _namespaces.RemoveByCrefId(uniqueCrefId)
                    AllItems.RemoveByCrefId(uniqueCrefId)
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Turns one code-model element into a CodeMember2, applies the profile's accessibility and
    ''' kind switches and the comment and type filters, and stores it in its kind collection and
    ''' AllItems; it then recurses into the members of types and namespaces. A Return from the
    ''' accessibility check leaves the whole Sub, so members nested in a type whose access level is
    ''' excluded are never visited. Exceptions in either part are swallowed, so one bad element does
    ''' not stop its siblings.
    ''' </summary>
    Private Sub GetCodeElementDetails(ByVal codeElement As EnvDTE.CodeElement, ByVal parentElement As EnvDTE.CodeElement, Optional ByVal startPoint As EnvDTE.EditPoint = Nothing, Optional ByVal endPoint As EnvDTE.EditPoint = Nothing)
        Dim collection As CodeMemberCollection = Nothing
        Dim existingNamespace As CodeMember2 = Nothing
        Dim existingStructure As CodeMember2 = Nothing
        Dim existingClass As CodeMember2 = Nothing
        Try
            Dim member As CodeMember2 = CodeMember2.CreateFor(parentElement, codeElement, Me, ProjectProfile, True)
            ' Every created element takes a sort number, even one rejected below, so numbers
            ' follow code-model order with gaps.
            member.SortOrder = CStr(_sortIndex)
            _sortIndex += 1

            If member IsNot Nothing Then
                If Not TypeOf member Is NamespaceDocElement Then
                    ' Each access level maps to one profile switch and any other level is
                    ' rejected; namespaces skip this check.
                    Select Case member.Accessibility
                        Case EnvDTE.vsCMAccess.vsCMAccessPublic
                            If Not ProjectProfile.comPublic Then Return
                        Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                            If Not ProjectProfile.comPrivate Then Return
                        Case EnvDTE.vsCMAccess.vsCMAccessProject
                            If Not ProjectProfile.comFriend Then Return
                        Case EnvDTE.vsCMAccess.vsCMAccessProtected
                            If Not ProjectProfile.comProtected Then Return
                        Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                            If Not ProjectProfile.comProtectedFriend Then Return
                        Case Else
                            Return
                    End Select
                End If

                Dim isAccepted As Boolean = False
                Dim uniqueCrefId As String
                Select Case True
                    Case TypeOf member Is ClassElement
                        ' VB Modules need comStdModule and classes need comObject. When a partial
                        ' class is met again with a comment, that comment is copied to the stored
                        ' part if the stored part has none; otherwise the first comment is kept
                        ' and the duplicate is logged.
                        If member.MemberElement.Kind = EnvDTE.vsCMElement.vsCMElementModule Then
                            If ProjectProfile.comStdModule Then
                                member.CommentLines = member.ParseExistingComment()
                                If ShouldAddCommentedCodeElement(member) Then
                                    collection = _modules
                                    isAccepted = True
                                End If
                            End If
                        ElseIf ProjectProfile.comObject Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                uniqueCrefId = member.UniqueCrefId
                                If _modules.TryGetByCrefId(uniqueCrefId, existingClass) AndAlso member.HasComment Then
                                    If Not existingClass.HasComment Then
                                        existingClass.CommentLines = member.CommentLines
                                        existingClass.CommentFormat = member.CommentFormat
                                        existingClass.HasComment = True
                                    Else
                                        HelpSettings.Logger.WriteProfile("Partial class " & member.UniqueCrefId & " has duplicate comment in " & codeElement.ProjectItem.Name & ". Using comment from " & existingClass.ContainingItem.Name & ".", member)
                                    End If
                                End If
                                collection = _modules
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is FieldDocElement
                        ' And binds tighter than OrElse, so constants pass when comConstant is on,
                        ' and enum items also pass when comEnumeration is on even with comConstant
                        ' off.
                        If ProjectProfile.comConstant OrElse member.IsEnumItem And ProjectProfile.comEnumeration Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _constants
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is MethodDocumentation
                        If ProjectProfile.comDeclare Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _declares
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is DelegateMember
                        If ProjectProfile.comDelegate Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _delegates
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is EnumDocElement
                        If ProjectProfile.comEnumeration Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _enumerations
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is EventMember
                        If ProjectProfile.comEvent Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _events
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is InterfaceElement
                        If ProjectProfile.comInterface Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _interfaces
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is MethodMember
                        If ProjectProfile.comMethod Then
                            member.CommentLines = member.ParseExistingComment()
                            If Not ShouldAddCommentedCodeElement(member) Then
                                ' Rejected methods are remembered in _excludedMembers by FullName,
                                ' so ShouldAdd can stop an inherited method of the same name from
                                ' showing in this type.
                                _excludedMembers.AddWithCrefId(member, member.FullName)
                            Else
                                collection = _methods
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is PropertyDocumenter
                        If ProjectProfile.comProperty Then
                            ' Edit points passed in are copied to new points at the same offsets;
                            ' the recursive calls below pass none.
                            If startPoint IsNot Nothing Then
                                member.StartPoint = startPoint.CreateEditPoint()
                                member.StartPoint.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)
                            End If
                            If endPoint IsNot Nothing Then
                                member.EndPoint = endPoint.CreateEditPoint()
                                member.EndPoint.MoveToAbsoluteOffset(endPoint.AbsoluteCharOffset)
                            End If
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _properties
                                isAccepted = True
                            Else
                                ' Rejected properties are remembered by FullName for ShouldAdd,
                                ' like rejected methods.
                                _excludedMembers.AddWithCrefId(member, member.FullName)
                            End If
                        End If
                    Case TypeOf member Is StructureDocElement
                        If ProjectProfile.comStructure Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                uniqueCrefId = member.UniqueCrefId
                                If _structures.TryGetByCrefId(uniqueCrefId, existingStructure) AndAlso member.HasComment Then
                                    If existingStructure.HasComment Then
                                        HelpSettings.Logger.WriteProfile("Partial structure " & member.UniqueCrefId & " has duplicate comment in " & codeElement.ProjectItem.Name & ". Using comment from " & existingStructure.ContainingItem.Name & ".", member)
                                    Else
                                        existingStructure.CommentLines = member.CommentLines
                                        existingStructure.CommentFormat = member.CommentFormat
                                        existingStructure.HasComment = True
                                    End If
                                End If
                                collection = _structures
                                isAccepted = True
                            End If
                        End If
                    Case TypeOf member Is NamespaceDocElement
                        member.CommentLines = member.ParseExistingComment()
                        If ShouldAddCommentedCodeElement(member) Then
                            uniqueCrefId = member.UniqueCrefId
                            If _namespaces.TryGetByCrefId(uniqueCrefId, existingNamespace) AndAlso member.HasComment Then
                                If existingNamespace.HasComment Then
                                    HelpSettings.Logger.WriteProfile("Namespace " & member.FullName & " has duplicate comment in " & codeElement.ProjectItem.Name & ". Using comment from " & existingNamespace.ContainingItem.Name & ".", member)
                                Else
                                    existingNamespace.CommentLines = member.CommentLines
                                    existingNamespace.CommentFormat = member.CommentFormat
                                    existingNamespace.HasComment = True
                                End If
                            End If
                            collection = _namespaces
                            isAccepted = True
                        End If
                    Case TypeOf member Is VariableElement
                        If ProjectProfile.comVariable Then
                            member.CommentLines = member.ParseExistingComment()
                            If ShouldAddCommentedCodeElement(member) Then
                                collection = _variables
                                isAccepted = True
                            End If
                        End If
                End Select
                ' Accepted elements still go through ComputeProperties and the type filter; only
                ' then are they stored under their UniqueCrefId in the kind collection and in
                ' AllItems.
                If isAccepted Then
                    member.ComputeProperties()
                    If _typeFilter.Matches(member) Then
                        uniqueCrefId = member.UniqueCrefId
                        collection.AddWithCrefId(member, uniqueCrefId)
                        AllItems.AddWithCrefId(member, uniqueCrefId)
                        ' Extension methods are also listed in _extensionMethods, which
                        ' GetExtensionMethodMembers scans to attach them to the types they extend.
                        If collection Is _methods AndAlso DirectCast(member, MethodMember).IsExtensionMethod Then
                            _extensionMethods.AddWithCrefId(member, uniqueCrefId)
                        End If
                    End If
                End If
            End If
        Catch
        End Try
        Try
            ' Process the children.
            If codeElement.IsCodeType Then
                Dim cet As EnvDTE.CodeType = DirectCast(codeElement, EnvDTE.CodeType)
                For Each ce As EnvDTE.CodeElement In cet.Members
                    GetCodeElementDetails(ce, codeElement)
                Next
            ElseIf codeElement.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                Dim cen As EnvDTE.CodeNamespace = DirectCast(codeElement, EnvDTE.CodeNamespace)
                For Each ce As EnvDTE.CodeElement In cen.Members
                    Try
                        GetCodeElementDetails(ce, codeElement)
                    Catch
                    End Try
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stores a helper made by AddPropertyHelpers. It passes the same accessibility check as code
    ''' elements, needs comProperty, gets a generated XML comment marked as present, and goes into
    ''' _attachedProperties and AllItems when the type filter accepts it, all with the last
    ''' processed profile's settings.
    ''' </summary>
    Private Sub InsertPropertySemanticHelper(ByVal PropertySemanticHelper As IAttachedPropertyElement)
        Dim collection As CodeMemberCollection = Nothing
        Try
            Dim member As CodeMember2 = DirectCast(PropertySemanticHelper, CodeMember2)

            member.SortOrder = CStr(_sortIndex)
            _sortIndex += 1

            If member IsNot Nothing Then
                Select Case member.Accessibility
                    Case EnvDTE.vsCMAccess.vsCMAccessPublic
                        If Not ProjectProfile.comPublic Then Return
                    Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                        If Not ProjectProfile.comPrivate Then Return
                    Case EnvDTE.vsCMAccess.vsCMAccessProject
                        If Not ProjectProfile.comFriend Then Return
                    Case EnvDTE.vsCMAccess.vsCMAccessProtected
                        If Not ProjectProfile.comProtected Then Return
                    Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                        If Not ProjectProfile.comProtectedFriend Then Return
                    Case Else
                        Return
                End Select

                Dim isAccepted As Boolean = False
                If TypeOf member Is PropertyDocumenter AndAlso ProjectProfile.comProperty Then
                    member.CommentLines = member.GenerateXmlComment()
                    member.CommentFormat = OutputFormat.Chm
                    member.HasComment = True
                    collection = _attachedProperties
                    isAccepted = True
                End If
                If isAccepted Then
                    member.ComputeProperties()
                    If _typeFilter.Matches(member) Then
                        Dim uniqueCrefId As String = member.UniqueCrefId
                        collection.AddWithCrefId(member, uniqueCrefId)
                        AllItems.AddWithCrefId(member, uniqueCrefId)
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Registers one code-model element and its nested members without any profile filtering. An
    ''' element already in AllItems under its cref name is reused; otherwise a new one is created.
    ''' With useCounterKeys each call stores under the next value of a per-instance counter that
    ''' InitializeRepository does not reset, so the same element may be stored several times;
    ''' otherwise it is stored under its UniqueCrefId. When the parent is already in AllItems, the
    ''' element is also added to the parent's Members.
    ''' </summary>
    Friend Sub RegisterCodeElement(ByVal codeElement As EnvDTE.CodeElement, ByVal parentElement As EnvDTE.CodeElement, ByVal useCounterKeys As Boolean, Optional ByVal startPoint As EnvDTE.EditPoint = Nothing, Optional ByVal endPoint As EnvDTE.EditPoint = Nothing)
        Dim member As CodeMember2 = Nothing
        Dim parent As CodeMember2 = Nothing
        Try
            If Not AllItems.TryGetByCrefId(TopicNameResolver.GetElementCrefName(codeElement), member) Then
                member = CodeMember2.CreateFor(parentElement, codeElement, Me, ProjectProfile, False)
            End If
            If member IsNot Nothing Then
                Static keyCounter As Long = 0
                Dim key As String
                If Not useCounterKeys Then
                    key = member.UniqueCrefId
                Else
                    key = keyCounter.ToString()
                    keyCounter += 1
                End If
                If AllItems.TryGetByCrefId(TopicNameResolver.GetElementCrefName(parentElement), parent) Then
                    If parent IsNot member Then
                        parent.Members.TryAdd(member, key)
                    End If
                End If
                Select Case True
                    Case TypeOf member Is ClassElement
                        _modules.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is FieldDocElement
                        _constants.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is MethodDocumentation
                        _declares.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is DelegateMember
                        _delegates.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is EnumDocElement
                        _enumerations.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is EventMember
                        _events.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is InterfaceElement
                        _interfaces.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is MethodMember
                        _methods.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is PropertyDocumenter
                        ' Edit points passed in are copied to new points at the same offsets; the
                        ' recursive calls below pass none.
                        If startPoint IsNot Nothing Then
                            member.StartPoint = startPoint.CreateEditPoint()
                            member.StartPoint.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)
                        End If
                        If endPoint IsNot Nothing Then
                            member.EndPoint = endPoint.CreateEditPoint()
                            member.EndPoint.MoveToAbsoluteOffset(endPoint.AbsoluteCharOffset)
                        End If
                        _properties.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is StructureDocElement
                        _structures.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is NamespaceDocElement
                        _namespaces.AddWithCrefId(member, key)
                        AllItems.AddWithCrefId(member, key)
                    Case TypeOf member Is VariableElement
                        ' Public fields of classes and structures are stored among the properties,
                        ' and all other fields go to _variables.
                        If member.Accessibility = EnvDTE.vsCMAccess.vsCMAccessPublic And (parentElement.Kind = EnvDTE.vsCMElement.vsCMElementClass Or parentElement.Kind = EnvDTE.vsCMElement.vsCMElementStruct) Then
                            _properties.AddWithCrefId(member, key)
                            AllItems.AddWithCrefId(member, key)
                        Else
                            _variables.AddWithCrefId(member, key)
                            AllItems.AddWithCrefId(member, key)
                        End If
                End Select
            End If
        Catch
        End Try
        Try
            If codeElement.IsCodeType Then
                Dim codeType As EnvDTE.CodeType = DirectCast(codeElement, EnvDTE.CodeType)
                For Each child As EnvDTE.CodeElement In codeType.Members
                    RegisterCodeElement(child, codeElement, useCounterKeys)
                Next
            ElseIf codeElement.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
                Dim codeNamespace As EnvDTE.CodeNamespace = DirectCast(codeElement, EnvDTE.CodeNamespace)
                For Each child As EnvDTE.CodeElement In codeNamespace.Members
                    Try
                        RegisterCodeElement(child, codeElement, useCounterKeys)
                    Catch
                    End Try
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the classes, interfaces and structures of the active project without storing them in
    ''' the repository. For a solution folder, when enabled, the file list comes from the active
    ''' profile in the solution's settings; otherwise every project item is read. Closed web site
    ''' files are loaded first and their windows closed afterwards, and elements are deduplicated by
    ''' UniqueCrefId with the first one kept.
    ''' </summary>
    Friend Function CollectProjectElements(ByVal dteApp As EnvDTE.DTE) As CodeMemberCollection
        Dim codeElementsToDocument As New CodeMemberCollection
        Dim project As EnvDTE.Project = DteProjectHelper.GetActiveProject(dteApp)
        Dim fileList As ProjectItemCollection

        If DteProjectHelper.IsSolutionFolder(project) AndAlso IsEnabled Then
            Dim store As New SolutionProfileStore(dteApp.Solution, False)
            Dim profile As New ProjectProfile()
            store.LoadProjectProfile(store.GetActiveProfileName(), project, profile)
            fileList = profile.comCodeFiles
        Else
            fileList = DteProjectHelper.GetAllProjectItems(project)
        End If

        For Each projectItem As EnvDTE.ProjectItem In fileList
            Try
                Dim codeModelOpener As New DocumentWindowCloser

                Dim webProjectItem As VsWebSite.VSWebProjectItem
                If TypeOf projectItem.Object Is VsWebSite.VSWebProjectItem Then
                    webProjectItem = DirectCast(projectItem.Object, VsWebSite.VSWebProjectItem)
                Else
                    webProjectItem = Nothing
                End If

                Dim hasCodeModelBeenLoaded As Boolean = False

                ' Load the code model of a closed web site file.
                If webProjectItem IsNot Nothing AndAlso Not projectItem.IsOpen(EnvDTE.Constants.vsViewKindAny) Then
                    Try
                        webProjectItem.Load()
                        webProjectItem.WaitUntilReady()
                        hasCodeModelBeenLoaded = True
                    Catch
                    End Try
                End If

                Dim codeModelObject As EnvDTE.FileCodeModel = DteProjectHelper.GetFileCodeModel(projectItem)
                If codeModelObject IsNot Nothing Then
                    For Each codeElement As EnvDTE.CodeElement In codeModelObject.CodeElements
                        For Each element As CodeMember2 In GetCommentStasherCodeElements(codeElement, codeElement)
                            codeElementsToDocument.TryAdd(element, element.UniqueCrefId)
                        Next
                    Next
                End If
                codeModelOpener.CloseItemWindows(projectItem, project)

                If hasCodeModelBeenLoaded Then
                    DocumentWindowCloser.CloseProjectItemWindows(projectItem)
                End If
            Catch
            End Try
        Next

        Return codeElementsToDocument
    End Function

    ''' <summary>
    ''' Recursively collects elements for classes, interfaces and structures, including nested ones
    ''' and those inside namespaces; other kinds of elements are only searched for such types among
    ''' their members.
    ''' </summary>
    Private Function GetCommentStasherCodeElements(ByVal codeElement As EnvDTE.CodeElement, ByVal parentElement As EnvDTE.CodeElement) As CodeMemberCollection
        Dim codeElements As New CodeMemberCollection
        Dim member As CodeMember2 = Nothing

        If codeElement.Kind = EnvDTE.vsCMElement.vsCMElementClass OrElse codeElement.Kind = EnvDTE.vsCMElement.vsCMElementInterface OrElse codeElement.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
            member = CodeMember2.CreateFor(parentElement, codeElement, Me, ProjectProfile, True)
        End If

        If member IsNot Nothing Then
            Dim uniqueCrefId As String = member.UniqueCrefId
            codeElements.TryAdd(member, uniqueCrefId)
        End If

        'process subelements
        If codeElement.IsCodeType Then
            For Each child As EnvDTE.CodeElement In DirectCast(codeElement, EnvDTE.CodeType).Members
                For Each element As CodeMember2 In GetCommentStasherCodeElements(child, codeElement)
                    codeElements.TryAdd(element, element.UniqueCrefId)
                Next
            Next
        ElseIf codeElement.Kind = EnvDTE.vsCMElement.vsCMElementNamespace Then
            For Each child As EnvDTE.CodeElement In DirectCast(codeElement, EnvDTE.CodeNamespace).Members
                For Each element As CodeMember2 In GetCommentStasherCodeElements(child, codeElement)
                    codeElements.TryAdd(element, element.UniqueCrefId)
                Next
            Next
        End If
        Return codeElements
    End Function

    ''' <summary>
    ''' Adds the methods of one class, interface or structure and then the type itself, each with
    ''' its existing comment read and its prefixes stripped. Methods use TryAdd, so ones already
    ''' present stay; the type is added with AddWithCrefId to AllItems and to the collection of its
    ''' kind. A failure on one method skips only that method.
    ''' </summary>
    Friend Sub ProcessMethodMembers(ByVal codeElement As EnvDTE.CodeElement)
        Try
            If codeElement.Kind = EnvDTE.vsCMElement.vsCMElementClass OrElse codeElement.Kind = EnvDTE.vsCMElement.vsCMElementInterface OrElse codeElement.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
                Dim member As CodeMember2
                Dim uniqueCrefId As String
                For Each child As EnvDTE.CodeElement In DirectCast(codeElement, EnvDTE.CodeType).Members
                    Try
                        If child.Kind = EnvDTE.vsCMElement.vsCMElementFunction Then
                            member = CodeMember2.CreateFor(codeElement, child, Me, ProjectProfile, True)
                            If member IsNot Nothing Then
                                member.CommentLines = member.ParseExistingComment()
                                If member.HasComment Then
                                    member.CommentLines = CommentBlockReader.StripCommentPrefixes(member.CommentLines, member.XmlCommentLinePrefix, member.CommentFormat)
                                End If
                                uniqueCrefId = member.UniqueCrefId
                                _methods.TryAdd(member, uniqueCrefId)
                                AllItems.TryAdd(member, uniqueCrefId)
                            End If
                        End If
                    Catch
                    End Try
                Next
                Try
                    member = CodeMember2.CreateFor(codeElement, codeElement, Me, ProjectProfile, True)
                    If member IsNot Nothing Then
                        member.CommentLines = member.ParseExistingComment()
                        If member.HasComment Then
                            member.CommentLines = CommentBlockReader.StripCommentPrefixes(member.CommentLines, member.XmlCommentLinePrefix, member.CommentFormat)
                        End If
                        uniqueCrefId = member.UniqueCrefId
                        AllItems.AddWithCrefId(member, uniqueCrefId)
                        Select Case codeElement.Kind
                            Case EnvDTE.vsCMElement.vsCMElementClass
                                _modules.AddWithCrefId(member, uniqueCrefId)
                            Case EnvDTE.vsCMElement.vsCMElementInterface
                                _interfaces.AddWithCrefId(member, uniqueCrefId)
                            Case EnvDTE.vsCMElement.vsCMElementStruct
                                _structures.AddWithCrefId(member, uniqueCrefId)
                        End Select
                    End If
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as ProcessMethodMembers, applied to the properties of the type.
    ''' </summary>
    Friend Sub ProcessPropertyMembers(ByVal codeElement As EnvDTE.CodeElement)
        Try
            If codeElement.Kind = EnvDTE.vsCMElement.vsCMElementClass Or codeElement.Kind = EnvDTE.vsCMElement.vsCMElementInterface Or codeElement.Kind = EnvDTE.vsCMElement.vsCMElementStruct Then
                Dim member As CodeMember2
                Dim uniqueCrefId As String
                For Each child As EnvDTE.CodeElement In DirectCast(codeElement, EnvDTE.CodeType).Members
                    Try
                        If child.Kind = EnvDTE.vsCMElement.vsCMElementProperty Then
                            member = CodeMember2.CreateFor(codeElement, child, Me, ProjectProfile, True)
                            If member IsNot Nothing Then
                                member.CommentLines = member.ParseExistingComment()
                                If member.HasComment Then
                                    member.CommentLines = CommentBlockReader.StripCommentPrefixes(member.CommentLines, member.XmlCommentLinePrefix, member.CommentFormat)
                                End If
                                uniqueCrefId = member.UniqueCrefId
                                _properties.TryAdd(member, uniqueCrefId)
                                AllItems.TryAdd(member, uniqueCrefId)
                            End If
                        End If
                    Catch
                    End Try
                Next
                Try
                    member = CodeMember2.CreateFor(codeElement, codeElement, Me, ProjectProfile, True)
                    If member IsNot Nothing Then
                        member.CommentLines = member.ParseExistingComment()
                        If member.HasComment Then
                            member.CommentLines = CommentBlockReader.StripCommentPrefixes(member.CommentLines, member.XmlCommentLinePrefix, member.CommentFormat)
                        End If
                        uniqueCrefId = member.UniqueCrefId
                        AllItems.AddWithCrefId(member, uniqueCrefId)
                        Select Case codeElement.Kind
                            Case EnvDTE.vsCMElement.vsCMElementClass
                                _modules.AddWithCrefId(member, uniqueCrefId)
                            Case EnvDTE.vsCMElement.vsCMElementInterface
                                _interfaces.AddWithCrefId(member, uniqueCrefId)
                            Case EnvDTE.vsCMElement.vsCMElementStruct
                                _structures.AddWithCrefId(member, uniqueCrefId)
                        End Select
                    End If
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Determines whether the comment of the specified code element should be added to the result collection.
    ''' </summary>
    Private Function ShouldAddCommentedCodeElement(ByVal _codeElement As CodeMember2) As Boolean
        ' Decides acceptance from the comment and replaces CommentLines on the way. Without a
        ' comment the element passes only when its settings allow non-commented elements, and it
        ' then gets a generated comment. With a comment, prefixes are stripped; when conditional
        ' compilation is on, a non-empty compile-when condition must be a constant of the current
        ' profile, while an empty condition always passes.
        Dim returnValue As Boolean
        If Not _codeElement.HasComment Then
            If _codeElement.ProjectSettings.comNonCommented Then
                _codeElement.CommentLines = _codeElement.BuildCommentLines(False)
                _codeElement.CommentFormat = OutputFormat.Chm
                returnValue = True
            Else
                returnValue = False
            End If
        Else
            _codeElement.CommentLines = CommentBlockReader.StripCommentPrefixes(_codeElement.CommentLines, _codeElement.XmlCommentLinePrefix, _codeElement.CommentFormat)
            If Not _codeElement.ProjectSettings.useConditionalCompilation Then
                returnValue = True
            Else
                Dim cc As String
                Dim cci As IProjectDocumentation = _codeElement.CreateCommentReader()
                cc = cci.GetCompileWhen().Trim()
                _codeElement.PendingComment = Nothing
                If cc.Length <> 0 Then
                    returnValue = IsConditionDefined(cc)
                Else
                    returnValue = True
                End If
            End If
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the other members of the same kind whose FullName matches ignoring case, excluding
    ''' the member itself. Only methods, Declares and properties are looked up; other kinds get an
    ''' empty list, and each call scans the whole kind collection.
    ''' </summary>
    Friend Function FindSameNamedElements(ByVal member As CodeMember2) As CodeMemberCollection
        Dim result As CodeMemberCollection = Nothing
        Try
            result = New CodeMemberCollection
            Dim lowerName As String = member.FullName.ToLower()
            Select Case True
                Case TypeOf member Is MethodMember
                    For Each other As CodeMember2 In _methods
                        If other.FullName.ToLower().Equals(lowerName) And other IsNot member Then
                            result.Add(other)
                        End If
                    Next
                Case TypeOf member Is PropertyDocumenter
                    For Each other As CodeMember2 In _properties
                        If other.FullName.ToLower().Equals(lowerName) And other IsNot member Then
                            result.Add(other)
                        End If
                    Next
                Case TypeOf member Is MethodDocumentation
                    For Each other As CodeMember2 In _declares
                        If other.FullName.ToLower().Equals(lowerName) And other IsNot member Then
                            result.Add(other)
                        End If
                    Next
            End Select
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Expands a namespace placeholder topic into one topic per repository namespace whose full
    ''' name passes the topic's path check, returned sorted; any other topic yields an empty list.
    ''' </summary>
    Friend Function GetMatchingTopics(ByVal topic As Topic2) As TopicCollection
        Dim result As New TopicCollection
        If topic.IsNamespacePlaceholder Then
            For Each ns As NamespaceDocElement In _namespaces
                If topic.CheckNamespacePath(ns.FullName) Then
                    result.AddTopic(New Topic2(ns))
                End If
            Next
        End If
        Return result.SortTopics()
    End Function

#End Region
End Class
