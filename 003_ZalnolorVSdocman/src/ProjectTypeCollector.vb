' Collects the public types that a project can see from the rest of its solution, and answers
' documentation questions about them. It builds XML documentation IDs for methods, properties and
' events, lists a type's documentable members filtered by the project profile's access settings,
' resolves links, and finds the XML comment file that belongs to an assembly. Nearly every query
' goes through the lazy type properties, which call EnsureTypesLoaded once to fill the type
' collections, namespace indexes and extension method list together. Per-type member lists, member
' descriptors and comment file paths are each cached in a dictionary owned by one collector
' instance, so repeated queries for the same type or assembly do no reflection or file probing.
Imports EnvDTE
Imports EnvDTE80
Imports System.IO
Imports System.Reflection

Friend Class ProjectTypeCollector

#Region " Fields "

    Private m_dte As DTE
    Private m_projectProfile As Settings.ProjectProfile
    Private m_preferences As Settings.Preferences
    Private ReadOnly m_repository As CommentRepository
    ''' <summary>
    ''' When False, EnsureTypesLoaded leaves every type collection and index empty, so all lookups
    ''' against VisibleTypes fail.
    ''' </summary>
    Private m_isInCompileTime As Boolean = True
    Private m_projectReferences As IEnumerable(Of ProjectReference) = Nothing
    Private m_project As Project
    Private m_visibleTypes As TypeCollection = Nothing
    Private m_allTypes As TypeCollection = Nothing
    Private m_namespaces As NamespaceIndex = Nothing
    Private m_allNamespaces As NamespaceIndex = Nothing
    Private m_extensionMethodList As List(Of MethodInfo) = Nothing
    Private m_extensionMethods() As MethodInfo = Nothing
    ''' <summary>
    ''' Keyed by documentation ID, such as "M:NS.C.Run(System.Int32)", so the same member reached
    ''' through different types is built and its summary read only once.
    ''' </summary>
    Private m_descriptorCache As New EntryCollection
    ''' <summary>
    ''' These three caches are keyed by the type full name given to GetMethodNodes, GetPropertyNodes
    ''' and GetEventNodes, and each holds a CloneWithKeys of the list that was first returned.
    ''' </summary>
    Private m_methodCache As New Dictionary(Of String, EntryCollection)
    Private m_propertyCache As New Dictionary(Of String, EntryCollection)
    Private m_eventCache As New Dictionary(Of String, EntryCollection)
    ''' <summary>
    ''' Keyed by Assembly.FullName; a stored value of Nothing means the search already ran and found
    ''' no comment file, so it is not repeated.
    ''' </summary>
    Private m_commentFileCache As New Dictionary(Of String, String)
    Private Shared m_objectType As Type = Type.GetType("System.Object")

#End Region

    ''' <summary>
    ''' Returns the repository.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property Repository() As CommentRepository
        Get
            Return m_repository
        End Get
    End Property

    Friend ReadOnly Property IsInCompileTime() As Boolean
        Get
            Return m_isInCompileTime
        End Get
    End Property

    ''' <summary>
    ''' Cached after the first read; GetGacAssemblyPath reads it to compare GAC assemblies against
    ''' the project's referenced files.
    ''' </summary>
    Friend ReadOnly Property ProjectReferences() As IEnumerable(Of ProjectReference)
        Get
            If m_projectReferences Is Nothing Then
                m_projectReferences = DteProjectHelper.GetProjectReferences(Me.TargetProject)
            End If
            Return m_projectReferences
        End Get
    End Property

    Friend Shared ReadOnly Property ObjectType() As Type
        Get
            Return m_objectType
        End Get
    End Property

    Friend ReadOnly Property TargetProject() As Project
        Get
            Return m_project
        End Get
    End Property

    Friend ReadOnly Property VisibleTypes() As TypeCollection
        Get
            ' EnsureTypesLoaded assigns all four collections and the extension list before it
            ' loads anything, so even a failed load runs only once and later reads get the same,
            ' possibly empty, objects.
            If m_visibleTypes Is Nothing Then EnsureTypesLoaded()
            Return m_visibleTypes
        End Get
    End Property

    ''' <summary>
    ''' Returns the type dictionary, contains only types from other than own classes.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property AllTypes() As TypeCollection
        Get
            If m_allTypes Is Nothing Then EnsureTypesLoaded()
            Return m_allTypes
        End Get
    End Property

    Friend ReadOnly Property Namespaces() As NamespaceIndex
        Get
            If m_namespaces Is Nothing Then EnsureTypesLoaded()
            Return m_namespaces
        End Get
    End Property

    Friend ReadOnly Property AllNamespaces() As NamespaceIndex
        Get
            If m_allNamespaces Is Nothing Then EnsureTypesLoaded()
            Return m_allNamespaces
        End Get
    End Property

    ''' <summary>
    ''' Retuns the array of extension methods.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property ExtensionMethods() As MethodInfo()
        Get
            ' The array is built once from the list and is not rebuilt afterwards.
            If m_extensionMethods Is Nothing Then
                If m_extensionMethodList Is Nothing Then EnsureTypesLoaded()
                m_extensionMethods = m_extensionMethodList.ToArray
            End If
            Return m_extensionMethods
        End Get
    End Property

    Public Sub New(ByVal proj As Project, ByVal projectProfile As Settings.ProjectProfile, _
            ByVal preferences As Settings.Preferences, ByVal isInCompileTime As Boolean, ByVal repository As CommentRepository)
        m_project = proj
        m_isInCompileTime = isInCompileTime
        m_dte = proj.DTE
        m_projectProfile = projectProfile
        m_preferences = preferences
        m_repository = repository
    End Sub

    ''' <summary>
    ''' Fills all five shared sets in a single pass; the lazy properties above depend on every one
    ''' of them being non-Nothing once this method returns.
    ''' </summary>
    Private Sub EnsureTypesLoaded()
        Dim types As TypeCollection
        m_allTypes = New TypeCollection
        m_visibleTypes = New TypeCollection
        m_allNamespaces = New NamespaceIndex
        m_namespaces = New NamespaceIndex
        m_extensionMethodList = New List(Of MethodInfo)
        Dim addToVisible As Boolean = True
        If IsInCompileTime Then
            ' Any exception while loading the types is swallowed, leaving whatever was registered
            ' before the failure.
            Try
                types = GetAssemblyTypes(Me.TargetProject)
                For Each foundType As Type In types
                    RegisterType(foundType, m_allTypes, m_visibleTypes, m_allNamespaces, m_namespaces, m_extensionMethodList, addToVisible)
                Next
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' RegisterType fills the "all" and "visible" sets from one call. EnsureTypesLoaded passes
    ''' m_allNamespaces as allNamespaceIndex and m_namespaces as visibleNamespaceIndex, and
    ''' isVisible is always True from there, so both indexes and both collections receive the same
    ''' types.
    ''' </summary>
    Private Sub RegisterType(ByVal foundType As Type, ByVal allTypeList As TypeCollection, _
            ByVal visibleTypeList As TypeCollection, ByVal allNamespaceIndex As NamespaceIndex, _
            ByVal visibleNamespaceIndex As NamespaceIndex, ByVal extensionMethodList As List(Of MethodInfo), ByVal isVisible As Boolean)
        ' Only public top-level or public nested types are registered. A type with no namespace
        ' makes GetOrAddGroup throw, because a Dictionary rejects a Nothing key; the Catch then
        ' keeps it in allTypeList only, leaving it out of the namespace indexes, the visible list
        ' and the extension scan.
        If foundType.IsPublic Or foundType.IsNestedPublic Then
            Try
                Dim fullName As String = foundType.FullName
                allTypeList.AddWithName(foundType, fullName)
                Dim namespaceEntry As NamespaceGroup = allNamespaceIndex.GetOrAddGroup(foundType.Namespace)
                namespaceEntry.Types.Add(foundType)
                If isVisible Then
                    visibleTypeList.AddWithName(foundType, fullName)
                    namespaceEntry = visibleNamespaceIndex.GetOrAddGroup(foundType.Namespace)
                    namespaceEntry.Types.Add(foundType)
                    extensionMethodList.AddRange(GetExtensionMethods(foundType))
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns the static public methods of a type that carry the extension attribute, provided the
    ''' type itself carries it. If the profile's comPublic setting is off, every candidate is
    ''' public, so none are added and the list comes back empty.
    ''' </summary>
    Private Function GetExtensionMethods(ByVal sourceType As Type) As List(Of MethodInfo)
        Dim result As List(Of MethodInfo) = New List(Of MethodInfo)
        ' An empty list is returned for a type without the attribute, so RegisterType can call
        ' AddRange on every type.
        If HasExtensionAttribute(sourceType) Then
            Try
                Dim array() As MethodInfo = sourceType.GetMethods(BindingFlags.Static Or BindingFlags.Public)
                Dim extensionMethod As MethodInfo
                For Each extensionMethod In array
                    If Not extensionMethod.IsConstructor Then
                        Dim allowed As Boolean = True
                        If extensionMethod.IsPublic And Not m_projectProfile.comPublic Then allowed = False
                        If allowed And HasExtensionAttribute(extensionMethod) Then
                            result.Add(extensionMethod)
                        End If
                    End If
                Next
            Catch
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Matches the attribute by its full type name instead of comparing types, so an attribute with
    ''' that name is recognized whichever assembly defines it. The False argument ignores inherited
    ''' attributes.
    ''' </summary>
    Private Function HasExtensionAttribute(ByVal member As MemberInfo) As Boolean
        Dim objs() As Object = member.GetCustomAttributes(False)
        For Each obj As Object In objs
            If obj.GetType.FullName.Equals("System.Runtime.CompilerServices.ExtensionAttribute") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the TypeCollection object containing all types (except own ones) of the specified project.
    ''' </summary>
    ''' <param name="sourceProject">The project, from which we need the types.</param>
    ''' <returns>The TypeCollection object with all types from the projeect.</returns>
    ''' <remarks></remarks>
    Friend Function GetAssemblyTypes(ByVal sourceProject As Project) As TypeCollection
        Dim result As New TypeCollection
        Dim projectName As String
        Try
            projectName = sourceProject.Properties.Item("AssemblyName").Value
        Catch
            ' If the AssemblyName property cannot be read, this fixed value is compared instead,
            ' so in practice no types are dropped.
            projectName = "+-*|"
        End Try
        'Get types from all projects in solution.
        Dim solutionTypes As TypeCollection = GetSolutionTypes(sourceProject, False)
        'loop through whole solution types and add to list only types from other assemblies.
        For Each foundType As Type In solutionTypes
            If foundType.Assembly.GetName.Name = projectName Then
                'if type comes from own assembly, ignore it.
            Else
                'if type comes from other assembly, add it.
                result.AddWithName(foundType, foundType.FullName)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns TypeCollection object containing all types that are publicly available.
    ''' </summary>
    ''' <param name="sourceProject">The DTE project.</param>
    ''' <param name="excludeGlobalTypes">Indicates whether types from assemblies in GAC will be excluded from the result.</param>
    ''' <returns>TypeCollection object containing all types that are publicly available.</returns>
    ''' <remarks></remarks>
    Private Shared Function GetSolutionTypes(ByVal sourceProject As Project, ByVal excludeGlobalTypes As Boolean) As TypeCollection
        Dim result As New TypeCollection
        Try
            Dim serviceProvider As IServiceProvider = New Microsoft.VisualStudio.Shell.ServiceProvider(CType(sourceProject.DTE, _
                Microsoft.VisualStudio.OLE.Interop.IServiceProvider))
            Dim dynTypeService As Microsoft.VisualStudio.Shell.Design.DynamicTypeService = _
                        CType(serviceProvider.GetService(GetType(Microsoft.VisualStudio.Shell.Design.DynamicTypeService)), _
                        Microsoft.VisualStudio.Shell.Design.DynamicTypeService)
            Dim solution As Microsoft.VisualStudio.Shell.Interop.IVsSolution = _
                 CType(serviceProvider.GetService(GetType(Microsoft.VisualStudio.Shell.Interop.SVsSolution)), _
                 Microsoft.VisualStudio.Shell.Interop.IVsSolution)
            ' Get the hierarchy interface.
            Dim projectHierarchy As Microsoft.VisualStudio.Shell.Interop.IVsHierarchy
            ' The project hierarchy is looked up by the project's UniqueName; the type discovery
            ' service is scoped to that hierarchy.
            solution.GetProjectOfUniqueName(sourceProject.UniqueName, projectHierarchy)
            ' Create ITypeDiscoveryService interface.
            Dim typeDiscovery As System.ComponentModel.Design.ITypeDiscoveryService = _
                dynTypeService.GetTypeDiscoveryService(projectHierarchy)
            Dim completeType As Type
            For Each completeType In typeDiscovery.GetTypes(GetType(Object), excludeGlobalTypes)   'loop through types
                If Not completeType Is Nothing Then
                    If completeType.IsPublic AndAlso Not result.ContainsName(completeType.FullName) Then
                        result.AddWithName(completeType, completeType.FullName)
                    End If
                End If
            Next
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing for interfaces and value types, which ends the recursion in
    ''' BuildInheritedMembers.
    ''' </summary>
    Friend Shared Function GetBaseClass(ByVal sourceType As Type) As System.Type
        If sourceType.IsClass Then Return sourceType.BaseType
        Return Nothing
    End Function

    ''' <summary>
    ''' Recurses down to the root class before adding the current type, so the list runs from most
    ''' base to most derived. For C inheriting B: Object is added first, then B, then C. An
    ''' interface or structure yields a list holding only itself.
    ''' </summary>
    Friend Shared Function BuildInheritedMembers(ByVal sourceType As Type, ByVal commentRepository As CommentRepository) As EntryCollection
        Dim result As New EntryCollection
        Dim baseType As System.Type = GetBaseClass(sourceType)
        If Not baseType Is Nothing Then result = BuildInheritedMembers(baseType, commentRepository)
        Dim reference As New DocReference(sourceType, commentRepository, Nothing)
        result.AddWithKey(reference, sourceType.FullName)
        Return result
    End Function

    ''' <summary>
    ''' Only a type found in VisibleTypes can be checked; an unknown name gives False unless it
    ''' equals baseTypeName exactly.
    ''' </summary>
    Friend Function IsTypeAssignable(ByVal typeName As String, ByVal baseTypeName As String) As Boolean
        'If the names are same, return true.
        If typeName = baseTypeName Then Return True
        If typeName = "System.Object" Then Return False
        Dim foundType As Type
        If VisibleTypes.TryGetType(typeName, foundType) Then
            Return InheritsFrom(foundType, baseTypeName)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Walks upward recursively, comparing each level's GetTypeKey to baseTypeName. A class follows
    ''' its BaseType chain and then every interface it implements. An interface follows the
    ''' interfaces it inherits. A structure checks only its interfaces, not the ValueType chain.
    ''' </summary>
    Private Function InheritsFrom(ByVal sourceType As Type, ByVal baseTypeName As String) As Boolean
        'If the names are same, return true.
        If GetTypeKey(sourceType) = baseTypeName Then Return True

        'If the name of type is System.Object, retrun false. It cannot be found in parent of parent.
        If sourceType.FullName = "System.Object" Then Return False

        Dim parentTypes As Type()
        parentTypes = New Type() {}
        'If the type is class, the parent type is its baset type.
        If sourceType.IsClass Then
            parentTypes = New Type() {sourceType.BaseType}
        Else
            'If the type is interface, get its interfaces.
            If sourceType.IsInterface Then parentTypes = sourceType.GetInterfaces
        End If

        For Each parentType As Type In parentTypes
            If InheritsFrom(parentType, baseTypeName) Then Return True
        Next

        Dim interfaceList() As Type = Nothing
        If sourceType.IsClass Or sourceType.IsValueType Then
            interfaceList = sourceType.GetInterfaces
        End If
        If Not interfaceList Is Nothing Then
            For Each interfaceType As Type In interfaceList
                If InheritsFrom(interfaceType, baseTypeName) Then Return True
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' A generic type is keyed by its open definition, so List(Of String) and List(Of Int32) both
    ''' give "System.Collections.Generic.List`1". The "&amp;" that ByRef types carry in FullName is
    ''' stripped, so a ByRef Int32 gives "System.Int32".
    ''' </summary>
    Friend Function GetTypeKey(ByVal sourceType As Type) As String
        Dim result As String = String.Empty
        If Not sourceType.IsGenericType Then
            result = sourceType.FullName
        Else
            result = sourceType.GetGenericTypeDefinition().FullName
        End If
        result = result.Replace("&", "")
        Return result
    End Function

    ''' <summary>
    ''' Builds the list of documentable methods for a visible type, keyed by label. The first method
    ''' with a given label becomes the entry; later ones with the same label are linked to it in
    ''' both directions and the entry is flagged as overloaded. A clone is cached and handed out on
    ''' later calls.
    ''' </summary>
    Friend Function GetMethodNodes(ByVal typeName As String) As EntryCollection
        Dim result As New EntryCollection
        Try
            'Original methods are added to dictionary. All other overloads will refer to the original method.
            Dim cached As EntryCollection
            ' A cache hit returns a fresh CloneWithKeys, so a caller's changes to the list do not
            ' alter the cached copy.
            If m_methodCache.TryGetValue(typeName, cached) Then Return cached.CloneWithKeys
            Dim sourceType As Type = VisibleTypes.Item(typeName)
            Dim allowed As Boolean
            ' FlattenHierarchy adds inherited static members; inherited instance members are
            ' returned by GetMethods in any case, so the list covers the full hierarchy.
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static _
                        Or BindingFlags.Public Or BindingFlags.NonPublic _
                        Or BindingFlags.FlattenHierarchy
            ' methodes
            For Each foundMethod As MethodInfo In sourceType.GetMethods(flags)
                ' skip private
                If Not foundMethod.IsPrivate And Not foundMethod.IsAssembly _
                            And Not foundMethod.IsConstructor And Not foundMethod.IsSpecialName Then
                    ' check access modifiers
                    allowed = True
                    ' The ElseIf chain applies the first access level that matches, and each level
                    ' is allowed only when the project profile switches on that level of
                    ' documentation.
                    If foundMethod.IsPublic And Not m_projectProfile.comPublic Then
                        allowed = False
                    ElseIf foundMethod.IsFamily And Not m_projectProfile.comProtected Then
                        allowed = False
                    ElseIf foundMethod.IsFamilyOrAssembly And Not m_projectProfile.comProtectedFriend Then
                        allowed = False
                    End If
                    'process only allowed methods
                    If allowed Then
                        Dim reference As DocReference = CreateMethodDescriptor(foundMethod)
                        Dim existing As DocReference
                        ' Example: two Write methods with the same Label leave one entry for
                        ' Write; each one's OverloadedList holds the other under its
                        ' ShortNameWithParams, and only the first keeps a place in result.
                        If result.TryGetValue(reference.Label, existing) Then    'overloaded method
                            existing.ExternalInfo.OverloadedList.TryAdd(reference, reference.ExternalInfo.ShortNameWithParams)
                            existing.ExternalInfo.IsOverloaded = True
                            reference.ExternalInfo.OverloadedList.TryAdd(existing, existing.ExternalInfo.ShortNameWithParams)
                        Else
                            result.AddWithKey(reference, reference.Label)
                        End If
                    End If
                End If
            Next
        Catch
        End Try
        ' This runs only after a cache miss, because a hit returns early inside the Try. If
        ' reflection threw, for example because typeName is not in VisibleTypes, the partial or
        ' empty list is cached, so the call is not retried for that name.
        m_methodCache.Add(typeName, result.CloneWithKeys)
        Return result
    End Function

    Friend Function CreateMethodDescriptor(ByVal sourceMethod As MethodInfo) As DocReference
        Dim docId As String = GetMethodDocId(sourceMethod, True)
        Return CreateDescriptor(sourceMethod, docId)
    End Function

    Friend Function CreatePropertyDescriptor(ByVal sourceProperty As PropertyInfo) As DocReference
        Dim docId As String = GetPropertyDocId(sourceProperty, True)
        Return CreateDescriptor(sourceProperty, docId)
    End Function

    Private Function CreateEventDescriptor(ByVal sourceEvent As EventInfo) As DocReference
        Dim docId As String = GetEventDocId(sourceEvent, True)
        Return CreateDescriptor(sourceEvent, docId)
    End Function

    ''' <summary>
    ''' Looks up the member by documentation ID first; on a miss it reads the summary from the
    ''' comment file once and stores it. Both the stored entry and each hit come from Duplicate(),
    ''' so callers never receive the instance that is held in the cache.
    ''' </summary>
    Private Function CreateDescriptor(ByVal member As MemberInfo, ByVal docId As String) As DocReference
        Dim reference As DocReference
        If m_descriptorCache.TryGetValue(docId, reference) Then
            reference = reference.Duplicate()
        Else
            Dim summary As String = GetSummaryText(member, docId)
            reference = New DocReference(member, summary, docId, Repository, Nothing)
            m_descriptorCache.AddWithKey(reference.Duplicate, docId)
        End If
        Return reference
    End Function

    ''' <summary>
    ''' Works like GetMethodNodes, but access is judged from the property's accessors through
    ''' AccessorInfo, so a property counts as public, protected or protected friend when either
    ''' accessor has that access.
    ''' </summary>
    Friend Function GetPropertyNodes(ByVal typeName As String) As EntryCollection
        Dim result As New EntryCollection
        Try
            'Original methods are added to dictionary. All other overloads will refer to the original method.
            Dim cached As EntryCollection
            If m_propertyCache.TryGetValue(typeName, cached) Then Return cached.CloneWithKeys
            Dim sourceType As Type = VisibleTypes.Item(typeName)
            Dim allowed As Boolean
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static _
                Or BindingFlags.Public Or BindingFlags.NonPublic _
                Or BindingFlags.FlattenHierarchy
            ' properties
            For Each foundProperty As PropertyInfo In sourceType.GetProperties(flags)
                Dim accessors As New AccessorInfo(foundProperty)
                ' skip private
                If (accessors.IsFamily Or accessors.IsFamilyOrAssembly Or accessors.IsPublic) _
                            And Not foundProperty.IsSpecialName Then
                    ' check access modifiers
                    allowed = True
                    ' Public is tested first, so a property with a public getter and a protected
                    ' setter is allowed whenever comPublic is on, even if comProtected is off.
                    If accessors.IsPublic And Not m_projectProfile.comPublic Then
                        allowed = False
                    ElseIf accessors.IsFamily And Not m_projectProfile.comProtected Then
                        allowed = False
                    ElseIf accessors.IsFamilyOrAssembly And Not m_projectProfile.comProtectedFriend Then
                        allowed = False
                    End If
                    ' process only allowed properties
                    If allowed Then
                        Dim reference As DocReference = CreatePropertyDescriptor(foundProperty)
                        Dim existing As DocReference
                        ' Indexers with the same label are linked as overloads of each other, in
                        ' the same way as overloaded methods.
                        If Not result.TryGetValue(reference.Label, existing) Then
                            result.AddWithKey(reference, reference.Label)
                        Else
                            existing.ExternalInfo.OverloadedList.TryAdd(reference, reference.ExternalInfo.ShortNameWithParams)
                            existing.ExternalInfo.IsOverloaded = True
                            reference.ExternalInfo.OverloadedList.TryAdd(existing, existing.ExternalInfo.ShortNameWithParams)
                        End If
                    End If
                End If
            Next
        Catch
        End Try
        m_propertyCache.Add(typeName, result.CloneWithKeys)
        Return result
    End Function

    ''' <summary>
    ''' Events are filtered by the access of their add accessor. Duplicate labels are not linked as
    ''' overloads; TryAdd keeps only the first event with a given label.
    ''' </summary>
    Friend Function GetEventNodes(ByVal typeName As String) As EntryCollection
        Dim result As New EntryCollection
        Try
            ' As with methods and properties, a cached list is returned as a clone, and a list
            ' that failed part-way is still cached below.
            If m_eventCache.ContainsKey(typeName) Then Return m_eventCache(typeName).CloneWithKeys
            Dim sourceType As Type = VisibleTypes.Item(typeName)
            Dim allowed As Boolean
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or _
                BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy
            For Each foundEvent As EventInfo In sourceType.GetEvents(flags)
                Dim addMethod As MethodInfo = foundEvent.GetAddMethod(True)
                ' skip private
                If Not addMethod.IsPrivate And Not addMethod.IsAssembly And Not foundEvent.IsSpecialName Then
                    ' check access modifiers
                    allowed = True
                    If addMethod.IsPublic And Not m_projectProfile.comPublic Then
                        allowed = False
                    ElseIf addMethod.IsFamily And Not m_projectProfile.comProtected Then
                        allowed = False
                    ElseIf addMethod.IsFamilyOrAssembly And Not m_projectProfile.comProtectedFriend Then
                        allowed = False
                    End If
                    ' process only allowed events
                    If allowed Then
                        Dim reference As DocReference = CreateEventDescriptor(foundEvent)
                        result.TryAdd(reference, reference.Label)
                    End If
                End If
            Next
        Catch
        End Try
        m_eventCache.Add(typeName, result.CloneWithKeys)
        Return result
    End Function

    ''' <summary>
    ''' Builds an XML documentation ID. Example: Console.WriteLine(String, Int32) gives
    ''' "M:System.Console.WriteLine(System.String,System.Int32)", and a method without parameters
    ''' gets no parentheses at all.
    ''' </summary>
    Private Function GetMethodDocId(ByVal sourceMethod As MethodInfo, ByVal withPrefix As Boolean) As String
        Dim result As String = String.Empty
        ' type
        If withPrefix Then result = "M:"
        result += sourceMethod.DeclaringType.FullName + "." + sourceMethod.Name
        ' generic methods
        If sourceMethod.IsGenericMethodDefinition Or sourceMethod.IsGenericMethod Then
            ' A generic method adds two backticks and its type-parameter count, so Convert(Of T)
            ' gives "M:NS.C.Convert``1(...)".
            result += "``" & sourceMethod.GetGenericArguments.Length
        End If
        ' parameters
        result += GetParameterList(sourceMethod)
        Return result
    End Function

    ''' <summary>
    ''' Indexer parameters come from the getter, or from the setter when there is no getter, so
    ''' "P:NS.C.Item(System.Int32)" for an indexer and "P:NS.C.Name" for a plain property.
    ''' </summary>
    Private Function GetPropertyDocId(ByVal sourceProperty As PropertyInfo, ByVal withPrefix As Boolean) As String
        Dim result As String = String.Empty
        ' type
        If withPrefix Then result = "P:"
        result += sourceProperty.DeclaringType.FullName + "." + sourceProperty.Name
        ' indexers
        Dim accessor As MethodInfo = sourceProperty.GetGetMethod(True)
        If accessor Is Nothing Then accessor = sourceProperty.GetSetMethod(True)
        result += GetParameterList(accessor)
        Return result
    End Function

    ''' <summary>
    ''' Event IDs never carry parameters, for example "E:NS.C.Changed".
    ''' </summary>
    Private Function GetEventDocId(ByVal sourceEvent As EventInfo, ByVal withPrefix As Boolean) As String
        Dim result As String = String.Empty
        ' type
        If withPrefix Then result = "E:"
        result += sourceEvent.DeclaringType.FullName + "." + sourceEvent.Name
        Return result
    End Function

    ''' <summary>
    ''' Joins the documentation names of the parameters with commas and no spaces; an empty string
    ''' is returned for no parameters, so callers can append the result directly.
    ''' </summary>
    Private Function GetParameterList(ByVal sourceMethod As MethodInfo) As String
        Dim addComma As Boolean = False
        Dim par() As ParameterInfo = sourceMethod.GetParameters
        If par.Length = 0 Then Return String.Empty
        Dim result As String = "("
        For Each parameter As ParameterInfo In par
            If addComma Then result += ","
            result += GetTypeDocName(parameter.ParameterType)
            addComma = True
        Next
        result += ")"
        Return result
    End Function

    ''' <summary>
    ''' Converts a parameter type to its documentation form. A type parameter of the class becomes
    ''' "`N" and one of the method becomes "``N" (N is its position), List(Of Int32) becomes
    ''' "System.Collections.Generic.List{System.Int32}", and the "&amp;" of ByRef types becomes "@",
    ''' so ByRef Int32 gives "System.Int32@".
    ''' </summary>
    Private Function GetTypeDocName(ByVal sourceType As Type) As String
        Dim result As String = String.Empty
        If sourceType.IsGenericParameter Then
            If sourceType.DeclaringMethod Is Nothing Then
                result += "`" & sourceType.GenericParameterPosition
            Else
                result += "``" & sourceType.GenericParameterPosition
            End If
        ElseIf Not sourceType.IsGenericType Then
            'array
            If sourceType.IsArray And sourceType.ContainsGenericParameters Then
                Dim name As String = sourceType.Name
                Dim elementType As Type = sourceType.GetElementType
                If elementType.IsGenericParameter Then
                    Dim ampersandIndex As Integer = name.IndexOf("&"c)
                    If ampersandIndex < 0 Then ampersandIndex = name.Length
                    Dim bracketIndex As Integer = name.IndexOf("["c)
                    If bracketIndex < 0 Then bracketIndex = name.Length
                    name = name.Substring(Math.Min(ampersandIndex, bracketIndex))
                    result += GetTypeDocName(elementType) & name
                End If
            Else
                result += sourceType.FullName
            End If
        Else
            Dim genericName As String = sourceType.GetGenericTypeDefinition().FullName
            Dim backtickIndex As Integer = genericName.IndexOf("`"c)
            ' The arity suffix is removed from the definition name, so "List`1" becomes "List"
            ' before the braces are added.
            If backtickIndex >= 0 Then genericName = genericName.Substring(0, backtickIndex)
            result += genericName + "{"
            Dim isFirst As Boolean = True
            For Each argumentType As Type In sourceType.GetGenericArguments
                Dim argumentName As String = GetTypeDocName(argumentType)
                If Not isFirst Then result += ","
                result += argumentName
                isFirst = False
            Next
            result += "}"
        End If
        'ByRef parameter (marked with &): replace by @
        result = result.Replace("&", "@")
        Return result
    End Function

    ''' <summary>
    ''' Tries to find the method from method signature.
    ''' </summary>
    ''' <param name="typeName">The type full namne, like "System.Console".</param>
    ''' <param name="methodName">The name of the method that should be found, like "WriteLine".</param>
    ''' <param name="parameterTypes">The array of parameter types, like {"System.string", "System.Int32"}.
    ''' Note that parameters should be in full name form.
    ''' </param>
    ''' <returns>Returns the System.Reflection.MethodInfo object if the method is found, else Nothing.</returns>
    ''' <remarks></remarks>
    Friend Function FindMethod(ByVal typeName As String, ByVal methodName As String, ByVal parameterTypes() As String) As MethodInfo
        Dim returnMethod As MethodInfo = Nothing
        Dim foundType As Type
        If VisibleTypes.TryGetType(typeName, foundType) Then
            For Each candidate As MethodInfo In foundType.GetMethods(BindingFlags.Instance Or _
                BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
                If MethodMatches(candidate, methodName, parameterTypes) Then
                    returnMethod = candidate
                    Exit For
                End If
            Next
        End If
        Return returnMethod
    End Function

    ''' <summary>
    ''' Returns array of methods with specified full name like "MyNamespace.MyClass.MyMethod".
    ''' </summary>
    ''' <returns>Returns array of found MethodInfo objects.</returns>
    ''' <remarks></remarks>
    Private Function FindMethodsByFullName(ByVal fullName As String) As MethodInfo()
        Dim returnMethodList() As MethodInfo
        returnMethodList = New MethodInfo() {}
        Dim lastDotIndex As Integer = fullName.LastIndexOf("."c)
        If lastDotIndex < 0 Then Return returnMethodList
        Dim foundType As Type
        Dim typeName As String = fullName.Substring(0, lastDotIndex)
        Dim methodName As String = fullName.Substring(lastDotIndex + 1)
        If VisibleTypes.TryGetType(typeName, foundType) Then
            Dim array() As MethodInfo = foundType.GetMethods(BindingFlags.Instance Or _
                            BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or _
                            BindingFlags.FlattenHierarchy)
            Dim foundMethodList As New List(Of MethodInfo)
            'Loop through methods
            For Each candidate As MethodInfo In array
                If candidate.Name = methodName Then foundMethodList.Add(candidate)
            Next
            returnMethodList = foundMethodList.ToArray
        End If
        Return returnMethodList
    End Function


    ''' <summary>
    ''' Tries to find the property from property signature.
    ''' </summary>
    ''' <param name="typeName">The type full namne, like "System.Console".</param>
    ''' <param name="propertyName">The name of the property that should be found, like "Item".</param>
    ''' <param name="parameterTypes">The array of parameter type full names, like {"System.string", "System.Int32"}.
    ''' Note that parameters should be in full name form.
    ''' </param>
    ''' <returns>The System.Reflection.PropertyInfo object if the property is found, else Nothing.</returns>
    ''' <remarks></remarks>
    Friend Function FindProperty(ByVal typeName As String, ByVal propertyName As String, ByVal parameterTypes() As String) As PropertyInfo
        Dim foundType As Type
        Dim returnProperty As PropertyInfo = Nothing
        If VisibleTypes.TryGetType(typeName, foundType) Then
            For Each candidate As PropertyInfo In foundType.GetProperties(BindingFlags.Instance Or _
                BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.FlattenHierarchy)
                If PropertyMatches(candidate, propertyName, parameterTypes) Then
                    returnProperty = candidate
                    Exit For
                End If
            Next
        End If
        Return returnProperty
    End Function

    Private Function MethodMatches(ByVal candidate As MethodInfo, ByVal methodName As String, ByVal parameterTypes() As String) As Boolean
        Dim matches As Boolean = False
        If Not candidate.Name = methodName Then Return False
        Dim param() As ParameterInfo = candidate.GetParameters
        ' The parameter counts must be equal before the types are compared one by one; an empty
        ' parameterTypes array matches only a method without parameters.
        If Not param.Length = parameterTypes.Length Then Return False
        For index As Integer = 0 To param.Length - 1
            If Not param(index).ParameterType.FullName = parameterTypes(index) Then Return False
        Next
        matches = True
        Return matches
    End Function

    Private Function PropertyMatches(ByVal candidate As PropertyInfo, ByVal propertyName As String, ByVal parameterTypes() As String) As Boolean
        Dim matches As Boolean = False
        If Not candidate.Name = propertyName Then Return False
        ' GetGetMethod and GetSetMethod without True return only public accessors, so a non-public
        ' accessor is treated as missing here.
        Dim accessor As MethodInfo = candidate.GetGetMethod
        If accessor Is Nothing Then accessor = candidate.GetSetMethod
        Dim paramList() As ParameterInfo = New ParameterInfo() {}
        If Not accessor Is Nothing Then paramList = accessor.GetParameters
        If Not paramList.Length = parameterTypes.Length Then Return False
        For index As Integer = 0 To paramList.Length - 1
            If Not paramList(index).ParameterType.FullName = parameterTypes(index) Then Return False
        Next
        matches = True
        Return matches
    End Function

    Friend Function LoadIncludeElement(ByVal member As MemberInfo, ByVal memberName As String, ByVal prefix As String) As LineList
        Dim lines As LineList = Nothing
        Try
            Dim commentFilePath As String = GetCommentFilePath(member.DeclaringType.Assembly)
            If commentFilePath Is Nothing Then Return lines
            Dim typeName As String = member.DeclaringType.FullName
            Dim xpath As String = "doc/members/member[@name='" & prefix & typeName + "." + memberName & "']/*"
            If File.Exists(commentFilePath) Then
                Dim includeElement As String = "<include file="""
                includeElement += commentFilePath
                includeElement += """ path="""
                includeElement += xpath & """ />"
                lines = New LineList
                lines.Add(includeElement)
            End If
        Catch
        End Try
        Return lines
    End Function

    ''' <summary>
    ''' Builds the same kind of include line, selecting only the summary element of the given docId,
    ''' and lets XmlCommentReader resolve it. An empty string is returned when the comment file is
    ''' missing or anything throws.
    ''' </summary>
    Friend Function GetSummaryText(ByVal member As MemberInfo, ByVal docId As String) As String
        Dim result As String = String.Empty
        Try
            Dim commentFilePath As String = GetCommentFilePath(member.DeclaringType.Assembly)
            If commentFilePath Is Nothing Then Return result
            Dim xpath As String = "doc/members/member[@name='" & docId & "']/summary"
            If File.Exists(commentFilePath) Then
                Dim includeElement As String = "<include file="""
                includeElement += commentFilePath
                includeElement += """ path="""
                includeElement += xpath & """ />"
                Dim lines As New LineList
                lines.Add(includeElement)
                Dim reader As New XmlCommentReader(m_projectProfile, m_preferences, Repository)
                reader.CommentLines = lines
                ' The reader gets no member, so the summary is resolved only from the included
                ' file content.
                reader.Member = Nothing
                Return reader.GetSummary
            End If
        Catch
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Returns the path of comment file for specified assembly.
    ''' </summary>
    ''' <param name="sourceAssembly">The assembly.</param>
    ''' <returns>The file path, or Nothing if the file is not found.</returns>
    ''' <remarks></remarks>
    Private Function GetCommentFilePath(ByVal sourceAssembly As Assembly) As String
        'Try to find the file in local dictionary, don't try to find the one that is already found.
        If m_commentFileCache.ContainsKey(sourceAssembly.FullName) Then
            Return m_commentFileCache(sourceAssembly.FullName)
        End If

        Dim commentFilePath As String
        commentFilePath = sourceAssembly.Location
        ' Only assemblies whose Location ends in .dll or .exe are searched; any other Location,
        ' including an empty one, is cached as Nothing.
        If Not (commentFilePath.ToLower.EndsWith(".dll") Or commentFilePath.ToLower.EndsWith(".exe")) Then
            commentFilePath = Nothing
        Else
            ' The four-character extension is swapped, so "...\lib\Foo.dll" gives
            ' "...\lib\Foo.xml", which GetLocalizedFilePath then probes along with its culture
            ' subfolders.
            commentFilePath = commentFilePath.Substring(0, commentFilePath.Length - 4) + ".xml"
            commentFilePath = GetLocalizedFilePath(commentFilePath)
            'If the comment file is not found near assembly, try to find it near the referenced assembly file.
            If commentFilePath Is Nothing Then
                'Get the file path of referenced assembly.
                commentFilePath = GetGacAssemblyPath(sourceAssembly)
                If Not commentFilePath Is Nothing Then
                    'Replace assembly file name with name of comment file.
                    commentFilePath = commentFilePath.Substring(0, commentFilePath.Length - 4) & ".xml"
                    commentFilePath = GetLocalizedFilePath(commentFilePath)
                End If
            End If

        End If
        'Add the found file name into dictionary. 
        m_commentFileCache.Add(sourceAssembly.FullName, commentFilePath)
        Return commentFilePath
    End Function

    ''' <summary>
    ''' Returns file path for file in current UICulture. If not found, return English file path, if exists.
    ''' </summary>
    ''' <param name="englishPath">Path of file in English.</param>
    ''' <returns>File path, or Nothing if the file is not found.</returns>
    ''' <remarks></remarks>
    Private Function GetLocalizedFilePath(ByVal englishPath As String) As String
        Dim commentFilePath As String = englishPath
        If File.Exists(commentFilePath) Then
            Return commentFilePath
        End If
        Dim cultureName As String = System.Globalization.CultureInfo.InstalledUICulture.TwoLetterISOLanguageName
        commentFilePath = GetCultureFilePath(englishPath, cultureName)
        If Not File.Exists(commentFilePath) Then
            ' When the installed culture is already English, the "en" subfolder has just been
            ' probed, so it is not probed again.
            If (cultureName = "en") Then Return Nothing
            commentFilePath = GetCultureFilePath(englishPath, "en")
            If File.Exists(commentFilePath) Then Return commentFilePath
            Return Nothing
        End If
        Return commentFilePath
    End Function

    ''' <summary>
    ''' Returns file path of the file for specified UICulture.
    ''' </summary>
    ''' <param name="englishPath">Path of file in English.</param>
    ''' <param name="cultureName">Two letter UICulture code.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetCultureFilePath(ByVal englishPath As String, ByVal cultureName As String) As String
        Dim fileName As String = Path.GetFileName(englishPath)
        Dim folder As String = Path.GetDirectoryName(englishPath)
        ' The trailing backslash makes the culture name a folder, so Combine places the file name
        ' inside it.
        folder = Path.Combine(folder, (cultureName + "\"))
        Return Path.Combine(folder, fileName)
    End Function

    ''' <summary>
    ''' Returns the path of the referenced assembly file for an assembly loaded from GAC.
    ''' </summary>
    ''' <param name="sourceAssembly">The assembly.</param>
    ''' <returns></returns>
    ''' <remarks>Returns the path of the referenced assembly file with the same name and version.</remarks>
    Private Function GetGacAssemblyPath(ByVal sourceAssembly As Assembly) As String
        If sourceAssembly.GlobalAssemblyCache Then
            Dim name As String
            Dim version As Version
            Dim assemblyList As IEnumerable(Of ProjectReference)
            Try
                name = Path.GetFileName(sourceAssembly.Location)
                version = sourceAssembly.GetName.Version
                assemblyList = ProjectReferences
                For Each reference As ProjectReference In assemblyList
                    Dim referencePath As String = reference.Path
                    If Not referencePath Is Nothing AndAlso Path.GetFileName(referencePath) = name Then
                        If AssemblyName.GetAssemblyName(referencePath).Version.Equals(version) Then Return referencePath
                    End If
                Next
                Return Nothing
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the path of assembly in GAC.
    ''' </summary>
    ''' <param name="sourceAssembly">The assembly.</param>
    ''' <returns></returns>
    ''' <remarks>Returns the path of assembly in GAC.</remarks>
    '''<devdoc>
    ''' This function is no longer used. The reason: registery is never updated on Windows 7 after adding or removing assembly in GAC. So it is better to check all assemblies.
    ''' </devdoc>
    Private Function GetGacAssemblyPathFromRegistry(ByVal sourceAssembly As Assembly) As String
        If sourceAssembly.GlobalAssemblyCache Then
            Dim name As String
            Dim version As Version
            Dim regKey As Microsoft.Win32.RegistryKey
            Try
                name = Path.GetFileName(sourceAssembly.Location)
                version = sourceAssembly.GetName.Version
                'Try to find the assembly path in Windows Assembly folder (used for .NET assemblies)
                regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Installer\Assemblies")
                Dim array() As String = regKey.GetSubKeyNames
                Dim assemblyPath As String
                For Each assemblyPath In array
                    assemblyPath = assemblyPath.Replace("|", "\")
                    If Path.GetFileName(assemblyPath) = name Then
                        If AssemblyName.GetAssemblyName(assemblyPath).Version.Equals(version) Then Return assemblyPath
                    End If
                Next
                'Try to find the assembly path in shared assemblies list (used for all other assemblies)
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDlls")
                array = regKey.GetValueNames
                Dim dllPath As String
                For Each dllPath In array
                    If Path.GetFileName(dllPath) = name Then
                        If AssemblyName.GetAssemblyName(dllPath).Version.Equals(version) Then Return dllPath
                    End If
                Next
                Return Nothing
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True when the name is itself a visible type, or when everything before the last dot is a
    ''' visible type with a member of that exact, case-sensitive name. GetMembers() without flags
    ''' sees only public members, so "NS.C.Run" is False if Run is not public.
    ''' </summary>
    Friend Function MemberExists(ByVal fullName As String) As Boolean
        Dim foundType As Type
        If VisibleTypes.ContainsName(fullName) Then
            Return True
        End If
        Dim lastDotIndex As Integer = fullName.LastIndexOf("."c)
        If lastDotIndex < 0 Then
            Return False
        End If
        Dim typeFullName As String = fullName.Substring(0, lastDotIndex)
        Dim memberShortName As String = fullName.Substring(lastDotIndex + 1)
        If Not VisibleTypes.TryGetType(typeFullName, foundType) Then Return False
        For Each member As MemberInfo In foundType.GetMembers
            If member.Name.Equals(memberShortName) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Modifies the member full identifier (like "P:MyNS.MyClass.My Property") for actual element.
    ''' </summary>
    ''' <param name="docId">The original full identifier.</param>
    ''' <param name="linkStyle"></param>
    ''' <returns>Modified full identifier.</returns>
    ''' <remarks></remarks>
    Friend Function FormatDocId(ByVal docId As String, ByVal linkStyle As TopicNameResolver.LinkStyle) As String
        Dim result As String
        Try
            Dim fullMemberName As String
            Dim prefix As String
            'Separates full member name and prefix from identifier.
            If docId.StartsWith("Overload:") Then
                fullMemberName = docId.Substring("Overload:".Length)
                prefix = "Overload:"
            ElseIf docId(1) <> ":"c Then
                fullMemberName = docId
                prefix = String.Empty
            Else
                fullMemberName = docId.Substring(2)
                prefix = docId.Substring(0, 2)
            End If
            'Search for namespace or type or its extension.
            Dim searchName As String = fullMemberName
            Dim isKnownType As Boolean = False
            isKnownType = VisibleTypes.ContainsName(searchName)
            If Not isKnownType Then
                ' When the name is not a type, the parameter list and then the last segment are
                ' removed, so "NS.C.Run(System.Int32)" is checked as the type "NS.C".
                Dim lastDotIndex As Integer = searchName.IndexOf("("c)
                If lastDotIndex >= 0 Then searchName = searchName.Substring(0, lastDotIndex)
                lastDotIndex = searchName.LastIndexOf("."c)
                If lastDotIndex >= 0 Then
                    searchName = searchName.Substring(0, lastDotIndex)
                    isKnownType = VisibleTypes.ContainsName(searchName)
                End If
            End If
            If Not isKnownType AndAlso Not TopicNameResolver.IsFrameworkNamespace(searchName & ".") Then Return String.Empty
            'Now handle methods
            Select Case prefix
                ' A bare name is classified here: with parentheses it becomes a method ID, a known
                ' type becomes "T:", and a method name becomes "Overload:" when several methods
                ' share it or its exact ID when there is one. With no match the docId stays
                ' unprefixed.
                Case String.Empty
                    Dim lastParenthesisIndex As Integer = fullMemberName.IndexOf("("c)
                    If lastParenthesisIndex >= 0 Then
                        docId = "M:" & fullMemberName
                    Else
                        If VisibleTypes.ContainsName(fullMemberName) Then
                            docId = "T:" & fullMemberName
                        Else
                            Dim methodInfoArray() As MethodInfo = FindMethodsByFullName(fullMemberName)
                            If methodInfoArray.Length > 1 Then
                                docId = "Overload:" + fullMemberName
                            ElseIf methodInfoArray.Length = 1 Then
                                docId = GetMethodDocId(methodInfoArray(0), True)
                            End If
                        End If
                    End If
                ' "M:" without a parameter list is resolved the same way, so "M:NS.C.Run" with two
                ' Run overloads becomes "Overload:NS.C.Run". An ID that already has parentheses is
                ' kept as given.
                Case "M:"
                    Dim lastParenthesisIndex As Integer = fullMemberName.IndexOf("("c)
                    If lastParenthesisIndex < 0 Then
                        Dim methodInfoArray() As MethodInfo = FindMethodsByFullName(fullMemberName)
                        If methodInfoArray.Length > 1 Then
                            docId = "Overload:" + fullMemberName
                        ElseIf methodInfoArray.Length = 1 Then
                            docId = GetMethodDocId(methodInfoArray(0), True)
                        End If
                    End If
            End Select
            result = TopicNameResolver.ResolveLinkTarget(docId, linkStyle)
            ' The "X=" marker is added to the resolved target whenever IsFrameworkNamespace
            ' rejects the full member name.
            If Not TopicNameResolver.IsFrameworkNamespace(fullMemberName) Then result = "X=" & result
        Catch
            result = String.Empty
        End Try
        Return result
    End Function

#Region " Classes "

    ''' <summary>
    ''' Maps namespace names to NamespaceGroup entries. AddGroupWithKey uses Dictionary.Add, which
    ''' throws on a duplicate or Nothing key, so RegisterType goes through GetOrAddGroup, which adds
    ''' a group only when none exists.
    ''' </summary>
    Friend Class NamespaceIndex
        Implements IEnumerable(Of NamespaceGroup)

        Private m_groups As Dictionary(Of String, NamespaceGroup) = New Dictionary(Of String, NamespaceGroup)

        Public Function GetOrAddGroup(ByVal name As String) As NamespaceGroup
            Dim entry As NamespaceGroup
            If Not TryGetGroup(name, entry) Then
                entry = New NamespaceGroup(name)
                AddGroupWithKey(entry, name)
            End If
            Return entry
        End Function

        Public Sub AddGroup(ByVal entry As NamespaceGroup)
            AddGroupWithKey(entry, entry.Name)
        End Sub

        Public Sub AddGroupWithKey(ByVal entry As NamespaceGroup, ByVal key As String)
            m_groups.Add(key, entry)
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_groups.Count
            End Get
        End Property

        Private Function GetNonGenericEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me.GetEnumerator
        End Function

        Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of NamespaceGroup) Implements _
            System.Collections.Generic.IEnumerable(Of NamespaceGroup).GetEnumerator
            ' Groups are enumerated in the dictionary's own order, not sorted by name.
            Return m_groups.Values.GetEnumerator
        End Function

        Default Public ReadOnly Property Item(ByVal key As String) As NamespaceGroup
            Get
                Return m_groups.Item(key)
            End Get
        End Property

        Public Function TryGetGroup(ByVal key As String, ByRef entry As NamespaceGroup) As Boolean
            Return m_groups.TryGetValue(key, entry)
        End Function

        Public Function ContainsGroup(ByVal key As String) As Boolean
            Return m_groups.ContainsKey(key)
        End Function

        Public Overrides Function ToString() As String
            Return m_groups.ToString
        End Function

    End Class

    ''' <summary>
    ''' One namespace name with the types registered under it; RegisterType fills Types through
    ''' GetOrAddGroup.
    ''' </summary>
    Friend Class NamespaceGroup

        Private m_name As String
        Private m_types As New TypeCollection

        Public ReadOnly Property Name() As String
            Get
                Return m_name
            End Get
        End Property

        Public Property Types() As TypeCollection
            Get
                Return m_types
            End Get
            Set(ByVal value As TypeCollection)
                m_types = value
            End Set
        End Property

        Public Sub New(ByVal name As String)
            m_name = name
        End Sub

    End Class

    ''' <summary>
    ''' Combines a property's getter and setter, including non-public ones, into single access
    ''' flags. Each flag is True when either accessor has that access, so a property with a public
    ''' getter and a private setter reports both IsPublic and IsPrivate.
    ''' </summary>
    Private Class AccessorInfo

        Private m_property As PropertyInfo
        Private m_getMethod As MethodInfo
        Private m_setMethod As MethodInfo

        Public Sub New(ByVal prop As PropertyInfo)
            m_property = prop
            ' A missing accessor stays Nothing; the flags below test for Nothing before reading
            ' it, so a read-only or write-only property is judged by its one accessor.
            m_getMethod = m_property.GetGetMethod(True)
            m_setMethod = m_property.GetSetMethod(True)
        End Sub
        Public ReadOnly Property IsPrivate() As Boolean
            Get
                Return ((Not m_getMethod Is Nothing AndAlso m_getMethod.IsPrivate) _
                Or (Not m_setMethod Is Nothing AndAlso m_setMethod.IsPrivate))
            End Get
        End Property
        Public ReadOnly Property IsPublic() As Boolean
            Get
                Return ((Not m_getMethod Is Nothing AndAlso m_getMethod.IsPublic) _
                Or (Not m_setMethod Is Nothing AndAlso m_setMethod.IsPublic))
            End Get
        End Property
        Public ReadOnly Property IsAssembly() As Boolean
            Get
                Return ((Not m_getMethod Is Nothing AndAlso m_getMethod.IsAssembly) _
                Or (Not m_setMethod Is Nothing AndAlso m_setMethod.IsAssembly))
            End Get
        End Property

        Public ReadOnly Property IsFamily() As Boolean
            Get
                Return ((Not m_getMethod Is Nothing AndAlso m_getMethod.IsFamily) _
                Or (Not m_setMethod Is Nothing AndAlso m_setMethod.IsFamily))
            End Get
        End Property
        Public ReadOnly Property IsFamilyOrAssembly() As Boolean
            Get
                Return ((Not m_getMethod Is Nothing AndAlso m_getMethod.IsFamilyOrAssembly) _
                Or (Not m_setMethod Is Nothing AndAlso m_setMethod.IsFamilyOrAssembly))
            End Get
        End Property
    End Class

#End Region

End Class
