' Models one Visual Studio code element, such as a class, method, property or variable, for a
' documentation generator. It reads the element through the EnvDTE code model and caches each
' derived value in a private field on first read. From these it builds names, cref IDs,
' declarations, XML comment text and template macros. CreateFor and FindMemberAtPoint pick the
' derived type for a code element, and they must set MemberElement before ParentElement, because
' the parent setter at once evaluates properties that read the member element. Comment text flows
' from ParseExistingComment, which fills CommentLines and CommentFormat, into CreateCommentReader
' and from there into ReadSummary, GetParameterLinks, GenerateXMLdoc and CompileBasicMacros, while
' InsertComment, InsertDescription and ReplaceComment write back into the editor inside undo
' contexts. The editor writes use the VB line-continuation helpers at the end of the class to find
' where a statement starts and ends.
#Region "Imports"
Imports EnvDTE
Imports EnvDTE80
Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Zalnolor.VSdocman.Settings
#End Region

Friend MustInherit Class CodeMember2
    ''' <summary>
    ''' Summary text cached by ReadSummary. Nothing means the summary has not been read yet, while
    ''' an empty string is a cached empty summary. GenerateXMLdoc resets it to Nothing after a read
    ''' made with an enabled reader.
    ''' </summary>
    Friend CachedSummary As String = Nothing
    ''' <summary>
    ''' Parameter entries cached by GetParameterLinks under the same rule: Nothing means unread.
    ''' GenerateXMLdoc clears it again after an enabled read.
    ''' </summary>
    Friend Parameters As EntryCollection = Nothing
    ''' <summary>
    ''' Type parameter entries cached by GetTypeParamLinks. Nothing until the first successful read.
    ''' </summary>
    Friend TypeParamLinks As EntryCollection = Nothing
    Friend ParentLinks As EntryCollection = Nothing
    Friend PropertyLinks As EntryCollection = Nothing
    Friend AttachedPropertyLinks As EntryCollection = Nothing
    Friend MethodLinks As EntryCollection = Nothing
    Friend EventLinks As EntryCollection = Nothing
    Friend ConstructorLinks As EntryCollection = Nothing
    Friend StructureLinks As EntryCollection = Nothing
    Friend InterfaceLinks As EntryCollection = Nothing
    Friend DelegateLinks As EntryCollection = Nothing
    Friend EnumLinks As EntryCollection = Nothing
    Friend FormLinks As EntryCollection = Nothing
    Friend ClassLinks As EntryCollection = Nothing
    Friend ModuleLinks As EntryCollection = Nothing
    Friend VariableLinks As EntryCollection = Nothing
    Friend ConstantLinks As EntryCollection = Nothing
    Friend VariableAndConstantLinks As EntryCollection = Nothing
    Friend BaseClassLinks As EntryCollection = Nothing
    Friend DerivedClassLinks As EntryCollection = Nothing
    ''' <summary>
    ''' When this collection exists, RegisterLink adds each registered link to it as well as to
    ''' InterestingLinks. While it is Nothing, RegisterLink skips it.
    ''' </summary>
    Friend OverloadLinks As EntryCollection = Nothing
    Friend NamespaceLinks As EntryCollection = Nothing
    Friend ExtensionMethodLinks As EntryCollection = Nothing

    ''' <summary>
    ''' Project profile associated with the object. Because there
    ''' is only one profile instance per Visual Studio project, 
    ''' the reference refers to an object that persists in
    ''' the repository for the lifetime of the solution
    ''' (until a project is removed from the solution).     
    '''</summary>
    Private ReadOnly _projectProfile As ProjectProfile

    '''<summary>
    ''' Repository instance, where all code elements are stored.
    ''' It allows easy access to other code elements and gives
    ''' the object the knowledge of solution and project settings.
    '''</summary>
    Private ReadOnly _repository As CommentRepository

    Private _commentText As String = Nothing
    Private _remarks As String = Nothing
    Private _returns As String = Nothing
    ''' <summary>
    ''' Links gathered for the member. RegisterLink adds to it under a key that is lowercased up to
    ''' the parameter list.
    ''' </summary>
    Private _interestingLinks As EntryCollection = New EntryCollection
    Private _fileNames As String = Nothing
    Private _containingItem As ProjectItem = Nothing
    ''' <summary>
    ''' TriState.True marks "not yet computed". A computed True converts back to TriState.True,
    ''' because True is -1 as an integer, so only a False result stays cached and a True result is
    ''' recomputed on every read. _isShadows and _isModule follow the same scheme.
    ''' </summary>
    Private _isVisualBasic As TriState = TriState.True
    Private _isShadows As TriState = TriState.True
    Private _isModule As TriState = TriState.True
    Private _flagsAttributeValue As String = Nothing
    Private _obsoleteMessage As String = Nothing
    Private _descriptionText As String
    ''' <summary>
    ''' vsCMElementOther marks the kind as unread. ElementKind fills it from MemberElement on first
    ''' use.
    ''' </summary>
    Private _elementKind As vsCMElement = vsCMElement.vsCMElementOther
    Private _dte As DTE = Nothing
    ''' <summary>
    ''' Maps generic placeholder keys such as `0 or ``0 to type parameter names. TypeNameMap builds
    ''' it from a copy of the parent's map.
    ''' </summary>
    Private _typeNameMap As StringDictionary = Nothing
    Private _name As String = Nothing
    Private _pureName As String = Nothing
    Private _fullName As String = Nothing
    Private _symbolKind As String = Nothing
    Private _members As CodeMemberCollection = New CodeMemberCollection
    Private _startPoint As EditPoint = Nothing
    Private _endPoint As EditPoint = Nothing
    Private _encodedLink As String = Nothing
    Private _uniqueCrefId As String = Nothing
    Private _parentFullName As String = Nothing
    Private _parentCrefId As String = Nothing
    Private _parentName As String = Nothing
    Private _hasAmbiguousName As Boolean
    Private _memberElement As CodeElement
    Private _pendingComment As String = Nothing
    ''' <summary>
    ''' Lines of the existing doc comment with their prefixes stripped. CreateCommentReader hands
    ''' them to every reader it builds, so they must be filled before a reader is made.
    ''' </summary>
    Private _commentLines As LineList = New LineList
    Private _hasComment As Boolean = False
    Private _parentElement As CodeElement
    ''' <summary>
    ''' vsCMElementOther marks the parent kind as unread. ParentKind fills it on first use.
    ''' </summary>
    Private _parentKind As vsCMElement = vsCMElement.vsCMElementOther
    ''' <summary>
    ''' Default sort key, held as text rather than as a number.
    ''' </summary>
    Private _sortOrder As String = "100"
    Private _commentFormat As OutputFormat
    Private _namespaceName As String = Nothing
    Private _isWinFormClass As Boolean = False
    ''' <summary>
    ''' Records whether _isWinFormClass has been computed, since False is also a valid cached answer
    ''' and cannot serve as the "unread" mark.
    ''' </summary>
    Private _isWinFormClassChecked As Boolean = False
    Private _typeParams As TypeParamCollection = New TypeParamCollection
    ''' <summary>
    ''' Cache for GetSourceCode. It is protected so derived types can read or preset the text.
    ''' </summary>
    Protected _sourceCodeCache As String = Nothing

    ''' <summary>
    ''' Matches the formatting markers that StripMarkers deletes: $i$, $ii$, $b$ and $bb$, the
    ''' paired $MSDNLS$…$MSDNLE$ and $LS$…$LE$ spans together with their contents, and the lone
    ''' $MSDNEL$ and $EL$. The lazy .*? ends each span at the first closing marker, so two spans on
    ''' one line are removed separately.
    ''' </summary>
    Private ReadOnly _markerRegex As Regex = New Regex("(\$(i|ii|b|bb)\$)|(\$MSDNLS\$.*?\$MSDNLE\$)|(\$MSDNEL\$)|(\$LS\$.*?\$LE\$)|(\$EL\$)", RegexOptions.Compiled)

    ''' <summary>
    ''' Each declaration cache below is filled by its Get…Declaration function on the first success.
    ''' A failed build leaves the cache Nothing, so the next call tries again.
    ''' </summary>
    Private _vbDeclaration As String = Nothing
    Private _oneLineVbDeclaration As String = Nothing
    Private _csharpDeclaration As String = Nothing
    Private _oneLineCsharpDeclaration As String = Nothing
    Private _cppDeclaration As String = Nothing
    Private _oneLineCppDeclaration As String = Nothing
    Private _cpp2Declaration As String = Nothing
    Private _oneLineCpp2Declaration As String = Nothing
    Private _jscriptDeclaration As String = Nothing
    Private _oneLineJScriptDeclaration As String = Nothing
    Private _oneLineDeclaration As String = Nothing

#Region "Properties"

    ''' <summary>
    ''' Doc comment as the code model exposes it. InsertDteDocComment assigns to it, and each
    ''' assignment rewrites the comment block in the document.
    ''' </summary>
    Protected Friend MustOverride Property DteDocComment() As String

    ''' <summary>
    ''' Attributes declared on the element. FindAttribute searches them, and InsertDescriptionVb
    ''' uses their count to choose how to insert a new attribute.
    ''' </summary>
    Protected Friend MustOverride ReadOnly Property Attributes() As List(Of AttributeInfo)

    ''' <summary>
    ''' If true, the code element uses '''-style comments.
    ''' </summary>
    Friend ReadOnly Property UsesDteDocComment() As Boolean
        Get
            ' True only when the derived type allows DTE doc comments, the recognized style is Chm
            ' or Pdf, and the prefix for the member's language is the standard ''' for VB or ///
            ' for C#. For example, a VB member whose configured prefix is anything other than '''
            ' always gets False and takes the line-by-line path in InsertCommentLines.
            Dim prefs As Preferences = Me.Repository.Preferences
            If Me.DteDocCommentSupported AndAlso _
              (prefs.commentStyleRecognize = OutputFormat.Chm Or _
                 prefs.commentStyleRecognize = OutputFormat.Pdf) Then
                If (Me.IsVisualBasic And prefs.xmlCommentLinePrefixVb.Equals("'''")) OrElse _
                (Not Me.IsVisualBasic And prefs.xmlCommentLinePrefixCsharp.Equals("///")) Then
                    Return True
                End If
            End If
            Return False
        End Get
    End Property

    '''<summary>
    ''' Determines if the DTE IDE automatically recognizes XML comments.
    '''</summary>
    Protected Overridable ReadOnly Property DteDocCommentSupported() As Boolean
        Get
            ' Base default. Derived types override it to send their comments through the
            ' line-by-line insertion path instead.
            Return True
        End Get
    End Property

    Protected ReadOnly Property UserPreferences() As Preferences
        Get
            Return Me.Repository.Preferences
        End Get
    End Property

    Friend ReadOnly Property ProjectSettings() As ProjectProfile
        Get
            Return _projectProfile
        End Get
    End Property

    '''<summary>
    ''' Repository where all code elements are stored.
    '''</summary>
    Friend ReadOnly Property Repository() As CommentRepository
        Get
            Return _repository
        End Get
    End Property

    Friend Property CommentText() As String
        Get
            ' Reads lazily the comment shared by the whole overload set. With an empty overload
            ' set, the text is cached as empty and no reader is built.
            If Me._commentText Is Nothing Then
                If (Me.Repository.GetOverloadSet(Me).Count = 0) Then
                    Me._commentText = String.Empty
                Else
                    Dim reader As IProjectDocumentation = Me.CreateCommentReader
                    ' The reader's GetOverloadsSummary, GetOverloadsRemarks and GetOverloadsExample results fill the
                    ' comment text, the remarks and the returns. All three are filled in one
                    ' read, which Remarks and Returns depend on.
                    Me._commentText = reader.GetOverloadsSummary
                    Me._remarks = reader.GetOverloadsRemarks
                    Me._returns = reader.GetOverloadsExample

                    ' If this member's summary came back empty, the first overload whose comment
                    ' is still unread reads its own. That read may then spread its text across the
                    ' set through the Else branch below; the local variable exists only to force
                    ' the read.
                    If Me._commentText.Length = 0 Then
                        Dim source As CodeMember2 = Nothing
                        For Each reference As DocReference In Me.Repository.GetOverloadSet(Me)
                            If (reference.Target._commentText Is Nothing) Then
                                source = reference.Target
                                Exit For
                            End If
                        Next
                        If (Not source Is Nothing) Then
                            Dim text As String = source.CommentText
                        End If
                    Else
                        ' A non-empty summary is copied, together with remarks and returns, into
                        ' every member of the overload set. Later reads on any of them then find
                        ' cached values and skip the reader.
                        For Each reference As DocReference In Me.Repository.GetOverloadSet(Me)
                            reference.Target.CommentText = Me._commentText
                            reference.Target.Remarks = Me._remarks
                            reference.Target.Returns = Me._returns
                        Next
                    End If
                End If
            End If
            Return Me._commentText
        End Get
        Set(ByVal value As String)
            Me._commentText = value
        End Set
    End Property

    Friend Property Remarks() As String
        Get
            ' When an overload set exists, reading CommentText fills _remarks as a side effect.
            ' Without one, the remarks are cached as empty.
            If (Me._remarks Is Nothing) Then
                If (Me.Repository.GetOverloadSet(Me).Count <> 0) Then
                    Dim text As String = Me.CommentText
                Else
                    Me._remarks = String.Empty
                End If
            End If
            Return Me._remarks
        End Get
        Set(ByVal Value As String)
            Me._remarks = Value
        End Set
    End Property

    Friend Property Returns() As String
        Get
            ' Same scheme as Remarks: the CommentText read fills _returns, and a member without an
            ' overload set caches an empty string.
            If (Me._returns Is Nothing) Then
                If (Me.Repository.GetOverloadSet(Me).Count <> 0) Then
                    Dim text As String = Me.CommentText
                Else
                    Me._returns = String.Empty
                End If
            End If
            Return Me._returns
        End Get
        Set(ByVal Value As String)
            Me._returns = Value
        End Set
    End Property

    Friend Property InterestingLinks() As EntryCollection
        Get
            Return Me._interestingLinks
        End Get
        Set(ByVal Value As EntryCollection)
            Me._interestingLinks = Value
        End Set
    End Property

    Friend ReadOnly Property FileNames() As String
        Get
            If (Me._fileNames Is Nothing) Then
                ' ProjectItem.FileNames takes a 1-based index, so 1 is the item's first file. The
                ' path is cached after the first read.
                Me._fileNames = Me.ContainingItem.FileNames(1S)
            End If
            Return Me._fileNames
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsEnumItem() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property ContainingItem() As ProjectItem
        Get
            If (Me._containingItem Is Nothing) Then
                ' The project item comes from the code element and is cached. A caller must set
                ' MemberElement before the first read.
                Me._containingItem = Me.MemberElement.ProjectItem
            End If
            Return Me._containingItem
        End Get
    End Property

    Friend ReadOnly Property IsVisualBasic() As Boolean
        Get
            If Me._isVisualBasic = TriState.True Then
                ' Compares the code model language GUID with the VB constant. Any other language,
                ' C# included, counts as not VB.
                Me._isVisualBasic = CType(Me.MemberElement.Language.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB), TriState)
            End If
            Return CBool(Me._isVisualBasic)
        End Get
    End Property

    Friend ReadOnly Property SingleLineCommentPrefix() As String
        Get
            If Me.IsVisualBasic Then
                ' Prefix of a plain single-line comment. TrimTrailingComment and
                ' GetOneLineDeclaration use it to cut a trailing comment off a code line.
                Return "'"
            End If
            Return "//"
        End Get
    End Property

    Friend ReadOnly Property XmlCommentLinePrefix() As String
        Get
            If Me.IsVisualBasic Then
                ' The XML comment prefix is a user preference kept per language, so a VB member
                ' and a C# member can use different prefixes.
                Return Me.UserPreferences.xmlCommentLinePrefixVb
            End If
            Return Me.UserPreferences.xmlCommentLinePrefixCsharp
        End Get
    End Property

    Friend ReadOnly Property IsCompactFramework() As Boolean
        Get
            ' A non-blank supportedNetCompactFramework setting means the project targets the
            ' Compact Framework. Whitespace alone counts as unset because of the Trim.
            If Me.ProjectSettings.supportedNetCompactFramework.Trim.Length > 0 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The base defaults from here to IsNotOverridable return empty, Nothing or False. Derived
    ''' member types override them with values read from their own code model objects.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property InitExpression() As String
        Get
            Return String.Empty
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Return Nothing
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsOverridable() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsOverrides() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsMustOverride() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsNotOverridable() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsShadows() As Boolean
        Get
            Try
                ' Shadowing is found by a search of the one-line declaration: the word "new"
                ' before any initializer "=" for C#, and the text "Shadows " for VB. An
                ' exception returns False and leaves the field unchanged, so the next read tries
                ' again.
                If (Me._isShadows = TriState.True) Then
                    If (Me.IsVisualBasic = False) Then
                        ' The C# test looks only left of the first "=", so an initializer such as
                        ' = new List<int>() does not count. For example, public new int X = 1
                        ' matches \bnew\s, but List<int> x = new List<int>() does not.
                        Me._isShadows = CType(Regex.IsMatch(Me.GetOneLineDeclaration.Split("="c)(0), "\bnew\s"), TriState)
                    Else
                        ' For VB, the text "Shadows " anywhere in the one-line declaration counts.
                        ' GetOneLineDeclaration has already removed any trailing comment from that
                        ' text.
                        Me._isShadows = CType(Me.GetOneLineDeclaration.IndexOf("Shadows ") >= 0, TriState)
                    End If
                End If
                Return CBool(Me._isShadows)
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Friend ReadOnly Property IsModule() As Boolean
        Get
            Try
                If Me._isModule = TriState.True Then
                    ' A member counts as a module member when its parent element is a VB Module.
                    ' The result is cached by the TriState scheme described at _isVisualBasic.
                    Me._isModule = CType(Me.ParentKind = vsCMElement.vsCMElementModule, TriState)
                End If
                Return CBool(Me._isModule)
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property IsShared() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property FlagsAttributeValue() As String
        Get
            Try
                ' Cached as "yes" when a System.FlagsAttribute is found, otherwise as an empty
                ' string. An exception also caches the empty string.
                If (Me._flagsAttributeValue Is Nothing) Then
                    Me._flagsAttributeValue = String.Empty
                    Dim attribute As AttributeInfo = Me.FindAttribute("System.FlagsAttribute")
                    If (Not attribute Is Nothing) Then
                        Me._flagsAttributeValue = "yes"
                    End If
                End If
                Return Me._flagsAttributeValue
            Catch ex As Exception
                Me._flagsAttributeValue = String.Empty
                Return String.Empty
            End Try
        End Get
    End Property

    Friend ReadOnly Property ObsoleteMessage() As String
        Get
            Try
                If (Me._obsoleteMessage Is Nothing) Then
                    Me._obsoleteMessage = String.Empty
                    Dim attribute As AttributeInfo = Me.FindAttribute("System.ObsoleteAttribute")
                    If Not attribute Is Nothing Then
                        Dim argumentText As String = attribute.Value
                        ' attribute.Value holds the raw argument text. For "Use Bar", True, the
                        ' comma lies at 1-based position 10, so Substring(0, 9) keeps the quoted
                        ' string, and cutting the outer quotes then gives Use Bar. With no comma
                        ' the index is 0, and only the quotes are cut.
                        If argumentText.Length <> 0 Then
                            Dim index As Integer = StringHelper.IndexOfOutsideQuotes(argumentText, ",", 1)
                            If index <> 0 Then
                                argumentText = argumentText.Substring(0, index - 1)
                            End If
                            argumentText = argumentText.Substring(1, (argumentText.Length - 2))
                            Me._obsoleteMessage = argumentText
                        Else
                            ' An Obsolete attribute without arguments yields a single space. The
                            ' result stays non-empty and so differs from the case of no attribute
                            ' at all.
                            Me._obsoleteMessage = " "
                        End If
                    End If
                End If
                Return Me._obsoleteMessage
            Catch ex As Exception
                Me._obsoleteMessage = String.Empty
                Return String.Empty
            End Try
        End Get
    End Property

    Friend ReadOnly Property DescriptionText() As String
        Get
            Try
                If Me._descriptionText Is Nothing Then
                    ' The empty string is cached before the lookup, so a member without the
                    ' attribute, or one whose lookup throws, keeps returning empty.
                    Me._descriptionText = String.Empty
                    Dim attribute As AttributeInfo = Me.FindAttribute("System.ComponentModel.DescriptionAttribute")
                    If Not attribute Is Nothing Then
                        Dim description As String = attribute.Value
                        ' The first and last characters of the argument, its quotes, are cut:
                        ' "Adds two numbers" in quotes becomes Adds two numbers.
                        description = description.Substring(1, (description.Length - 2))
                        Me._descriptionText = description
                    End If
                End If
                Return Me._descriptionText
            Catch ex As Exception
                Return Me._descriptionText
            End Try
        End Get
    End Property

    Friend ReadOnly Property ElementKind() As vsCMElement
        Get
            ' vsCMElementOther doubles as the "unread" mark, so an element whose kind really is
            ' Other is read from the code model on each call.
            If Me._elementKind = vsCMElement.vsCMElementOther Then
                Me._elementKind = Me.MemberElement.Kind
            End If
            Return Me._elementKind
        End Get
    End Property

    Friend ReadOnly Property DteApp() As DTE
        Get
            If Me._dte Is Nothing Then
                ' The DTE object comes from the code element and is cached. Later editor
                ' operations such as undo contexts and version checks go through it.
                Me._dte = Me.MemberElement.DTE
            End If
            Return Me._dte
        End Get
    End Property

    Friend Overridable ReadOnly Property IsGeneric() As Boolean
        Get
            Return False
        End Get
    End Property

    Friend ReadOnly Property TypeNameMap() As StringDictionary
        Get
            Dim parentMember As CodeMember2 = Nothing
            If (Me._typeNameMap Is Nothing) Then
                Me._typeNameMap = New StringDictionary
                ' The map starts as a clone of the parent's map, found by ParentCrefId, so a
                ' nested member also sees the type parameters of its enclosing types.
                If Me.Repository.AllItems.TryGetByCrefId(Me.ParentCrefId, parentMember) Then
                    Me._typeNameMap = parentMember.TypeNameMap.Clone
                End If

                If (Me.IsGeneric) Then
                    Dim index As Integer
                    Dim key As String
                    Dim typeParams As TypeParamCollection = Me.GetTypeParamCollection
                    Dim count As Integer = Me._typeNameMap.Count
                    ' Method, property and event parameters get ``0, ``1 and so on, while type
                    ' parameters continue the parent's numbering with a single backtick. For
                    ' example, a class whose parent map holds `0→T and which declares U gets `1→U,
                    ' and a generic method with parameter K gets ``0→K. typeParams is 1-based,
                    ' hence index + 1.
                    For index = 0 To typeParams.Count - 1
                        Select Case True
                            Case TypeOf Me Is MethodMember, TypeOf Me Is PropertyDocumenter, TypeOf Me Is EventMember
                                key = "``" & index
                            Case Else
                                key = "`" & (index + count)
                        End Select
                        Me._typeNameMap.Remove(typeParams(index + 1).Name)
                        Me._typeNameMap.Add(key, typeParams(index + 1).Name)
                    Next
                End If
            End If
            Return Me._typeNameMap
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property Name() As String
        Get
            Dim index As Integer
            If Me._name Is Nothing Then
                ' The name is PureName plus the generic part of FullName, taken from its last "(Of
                ' " for VB or last "<" for C#. For example, Ns.Box(Of T) gives Box(Of T) and
                ' Ns.Box<T> gives Box<T>, while non-generic members keep PureName.
                Me._name = Me.PureName
                If (Me.IsGeneric) Then
                    If (Me.IsVisualBasic = False) Then
                        index = Me.FullName.LastIndexOf("<"c)
                    Else
                        index = Me.FullName.LastIndexOf("(Of ")
                    End If
                    If (index >= 0) Then
                        Me._name = (Me._name & Me.FullName.Substring(index))
                    End If
                End If
            End If
            Return Me._name
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property PureName() As String
        Get
            If (Me._pureName Is Nothing) Then
                Me._pureName = Me.MemberElement.Name
                ' Square brackets are removed, so an escaped VB name such as [Error] becomes
                ' Error. FullName and ParentFullName strip brackets the same way.
                Me._pureName = Me._pureName.Replace("[", String.Empty)
                Me._pureName = Me._pureName.Replace("]", String.Empty)
            End If
            Return Me._pureName
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property FullName() As String
        Get
            Dim fullNameValue As String
            If Me._fullName Is Nothing Then
                Me._fullName = Me.MemberElement.FullName
                Me._fullName = Me._fullName.Replace("[", String.Empty)
                Me._fullName = Me._fullName.Replace("]", String.Empty)
            End If
            fullNameValue = Me._fullName
            Return fullNameValue
        End Get
    End Property

    ''' <summary>
    ''' The numeric index of the member's unique ID.
    ''' </summary>
    Friend ReadOnly Property CrefIndex() As Long
        Get
            Dim key As String
            Dim value As Integer
            ' Assigns each unique ID a number in the HelpSettings maps on first request, counting
            ' from the current map size. For example, in an empty map the first ID gets 0 and the
            ' next new ID gets 1. Both directions are recorded, so the number can be turned back
            ' into the ID.
            key = UniqueCrefId
            If Not (HelpSettings.IndexByName.TryGetValue(key, value)) Then
                value = HelpSettings.IndexByName.Count
                HelpSettings.IndexByName.Add(key, value)
                HelpSettings.NameByIndex.Add(value, key)
            End If
            Return value
        End Get
    End Property

    Friend ReadOnly Property SymbolKind() As String
        Get
            If (Me._symbolKind Is Nothing) Then
                Dim kind As String = String.Empty
                Try
                    ' The first matching type test wins, so the order of the cases decides the
                    ' kind of a type that passes more than one test. When nothing matches, the
                    ' empty string is cached like any other result, and an exception also leaves
                    ' it empty.
                    Select Case True
                        Case TypeOf Me Is MethodMember
                            kind = "Smethod"
                        Case TypeOf Me Is PropertyDocumenter
                            kind = "Sproperty"
                        Case TypeOf Me Is MethodDocumentation
                            kind = "Sdeclare"
                        Case TypeOf Me Is DelegateMember
                            kind = "Sdelegate"
                        Case TypeOf Me Is EventMember
                            kind = "Sevent"
                        Case TypeOf Me Is ClassElement
                            kind = "Sclass"
                        Case TypeOf Me Is FieldDocElement
                            kind = "Sconstant"
                        Case TypeOf Me Is EnumDocElement
                            kind = "Senumeration"
                        Case TypeOf Me Is InterfaceElement
                            kind = "Sinterface"
                        Case TypeOf Me Is NamespaceDocElement
                            kind = "Snamespace"
                        Case TypeOf Me Is StructureDocElement
                            kind = "Sstructure"
                        Case TypeOf Me Is VariableElement
                            kind = "Svariable"
                    End Select
                Catch exception As Exception
                End Try
                Me._symbolKind = kind
            End If
            Return Me._symbolKind
        End Get
    End Property

    Friend Property Members() As CodeMemberCollection
        Get
            Return Me._members
        End Get
        Set(ByVal Value As CodeMemberCollection)
            Me._members = Value
        End Set
    End Property

    Protected Friend Overridable ReadOnly Property BaseTypeCodeMembers() As CodeMemberCollection
        Get
            ' Base default: a new empty collection on each read. Types that have base types
            ' override it.
            Return New CodeMemberCollection
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property SuperClassCrefId() As String
        Get
            Return String.Empty
        End Get
    End Property

    Protected Friend Overridable Property StartPoint() As EditPoint
        Get
            Dim point As EditPoint = Nothing
            Try
                ' The code model start point is copied once and cached. Each read returns a fresh
                ' copy, so callers may move the returned point without moving the cache. Any
                ' failure returns Nothing.
                If Me._startPoint Is Nothing Then
                    Me._startPoint = Me.MemberElement.StartPoint.CreateEditPoint
                End If
                point = Me._startPoint.CreateEditPoint
            Catch exception As Exception
            End Try
            Return point
        End Get
        Set(ByVal Value As EditPoint)
            ' The setter stores a copy of the given point. The insertion methods use it to keep
            ' the start in step with text they have just added.
            Me._startPoint = Value.CreateEditPoint
        End Set
    End Property

    Protected Friend Overridable Property EndPoint() As EditPoint
        Get
            Dim point As EditPoint = Nothing
            Try
                ' Caches and copies the end point the same way StartPoint does. GetSourceCode and
                ' InsertDescriptionVb move the returned copy freely.
                If Me._endPoint Is Nothing Then
                    Me._endPoint = Me.MemberElement.EndPoint.CreateEditPoint
                End If
                point = Me._endPoint.CreateEditPoint
            Catch exception As Exception
            End Try
            Return point
        End Get
        Set(ByVal Value As EditPoint)
        End Set
    End Property

    Protected Friend Overridable ReadOnly Property EncodedLink() As String
        Get
            Dim link As String = Nothing
            Try
                ' The topic file name comes from TopicNameResolver and is cached. A failure
                ' returns Nothing and leaves the cache unset, so the next read tries again.
                If Me._encodedLink Is Nothing Then
                    link = TopicNameResolver.GetTopicFileNameByConvention(Me)
                    Me._encodedLink = link
                Else
                    link = Me._encodedLink
                End If
            Catch exception As Exception
            End Try
            Return link
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property CrefPrefix() As String
        Get
            ' Base prefix for cref IDs. CompileBasicMacros puts it before UniqueCrefId to form
            ' MEMBER-CREF.
            Return "T:"
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property UniqueCrefId() As String
        Get
            Try
                If (Me._uniqueCrefId Is Nothing) Then
                    ' VB and C# full names go through different metadata-name helpers. An
                    ' exception leaves the cache Nothing, so Nothing is returned and the next read
                    ' tries again.
                    If (Me.IsVisualBasic) Then
                        Me._uniqueCrefId = TypeReference.ToMetadataName(Me.FullName, True)
                    Else
                        Me._uniqueCrefId = CodeTypeRefInfo.ToMetadataName2(Me.FullName, True)
                    End If
                End If
            Catch exception As Exception
            End Try
            Return Me._uniqueCrefId
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property UniqueCrefIdParameterless() As String
        Get
            Return Me.UniqueCrefId
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property Prototype() As String
        Get
            Return Me.FullName
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property ParentFullName() As String
        Get
            If Me._parentFullName Is Nothing Then
                ' The parent's own full name is used unless there is no parent or the member is
                ' its own parent, as FindMemberAtPoint builds top-level elements. In that case the
                ' text before the last dot of FullName is used: A.B.C gives A.B. A name without a
                ' dot makes Left fail, and the value stays empty.
                If ((Not Me.ParentElement Is Nothing) AndAlso (Not Me.ParentElement Is Me.MemberElement)) Then
                    Me._parentFullName = Me.ParentElement.FullName
                    Me._parentFullName = Me._parentFullName.Replace("[", String.Empty)
                    Me._parentFullName = Me._parentFullName.Replace("]", String.Empty)
                Else
                    Me._parentFullName = String.Empty
                    Try
                        Dim lastDot As Integer = InStrRev(Me.FullName, ".")
                        Me._parentFullName = Left(Me.FullName, (lastDot - 1))
                    Catch exception As Exception
                    End Try
                End If
            End If
            Return Me._parentFullName
        End Get
    End Property

    Friend ReadOnly Property ParentCrefId() As String
        Get
            If (Me._parentCrefId Is Nothing) Then
                ' Converts ParentFullName with the same language-specific helper as UniqueCrefId,
                ' so the two IDs are comparable. TypeNameMap uses this ID to find the parent in
                ' the repository.
                If (Me.IsVisualBasic) Then
                    Me._parentCrefId = TypeReference.ToMetadataName(Me.ParentFullName, True)
                Else
                    Me._parentCrefId = CodeTypeRefInfo.ToMetadataName2(Me.ParentFullName, True)
                End If
            End If
            Return Me._parentCrefId
        End Get
    End Property

    Protected Friend Overridable Property ParentCrefLink() As String
        Get
            ' The prefix follows the parent kind: a namespace parent gives N: and any other parent
            ' gives T:. For example, N:MyApp.Core or T:MyApp.Core.Widget.
            Select Case Me.ParentKind
                Case vsCMElement.vsCMElementNamespace
                    Return ("N:" & Me.ParentCrefId)
                Case Else
                    Return ("T:" & Me.ParentCrefId)
            End Select
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Friend ReadOnly Property ParentName() As String
        Get
            If Me._parentName Is Nothing Then
                ' Reads the parent element's name and caches it. ParentElement must be set and
                ' must not be Nothing at the first read.
                Me._parentName = Me.ParentElement.Name
            End If
            Return Me._parentName
        End Get
    End Property

    Friend Property HasAmbiguousName() As Boolean
        Get
            Return Me._hasAmbiguousName
        End Get
        Set(ByVal Value As Boolean)
            Me._hasAmbiguousName = Value
        End Set
    End Property

    Friend Property MemberElement() As CodeElement
        Get
            Return Me._memberElement
        End Get
        Set(ByVal Value As CodeElement)
            Me._memberElement = Value
        End Set
    End Property

    Friend Property PendingComment() As String
        Get
            Return Me._pendingComment
        End Get
        Set(ByVal Value As String)
            Me._pendingComment = Value
        End Set
    End Property

    Friend Property CommentLines() As LineList
        Get
            Return Me._commentLines
        End Get
        Set(ByVal Value As LineList)
            Me._commentLines = Value
        End Set
    End Property

    Friend Property HasComment() As Boolean
        Get
            Return Me._hasComment
        End Get
        Set(ByVal Value As Boolean)
            Me._hasComment = Value
        End Set
    End Property

    Friend Property ParentElement() As CodeElement
        Get
            Return Me._parentElement
        End Get
        Set(ByVal Value As CodeElement)
            ' Setting the parent evaluates ParentKind, ParentName and ParentFullName at once, so
            ' their caches fill while the code elements are live. MemberElement must already be
            ' set, because ParentKind compares against it and ParentFullName may fall back to
            ' FullName.
            Me._parentElement = Value
            Dim kind As vsCMElement = Me.ParentKind
            Dim parentNameValue As String = Me.ParentName
            Dim parentFullNameValue As String = Me.ParentFullName
        End Set
    End Property

    Friend ReadOnly Property ParentKind() As vsCMElement
        Get
            If Me._parentKind = vsCMElement.vsCMElementOther Then
                ' A member that is its own parent is treated as sitting directly in a namespace,
                ' which also makes ParentCrefLink choose the N: prefix.
                If (Not Me.MemberElement Is Me.ParentElement) Then
                    Me._parentKind = Me.ParentElement.Kind
                Else
                    Me._parentKind = vsCMElement.vsCMElementNamespace
                End If
            End If
            Return Me._parentKind
        End Get
    End Property

    Friend Property SortOrder() As String
        Get
            Return Me._sortOrder
        End Get
        Set(ByVal Value As String)
            Me._sortOrder = Value
        End Set
    End Property

    Friend Property CommentFormat() As OutputFormat
        Get
            Return Me._commentFormat
        End Get
        Set(ByVal Value As OutputFormat)
            Me._commentFormat = Value
        End Set
    End Property

    Protected Friend Overridable ReadOnly Property Namespac() As CodeNamespace
        Get
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property NamespaceName() As String
        Get
            If Me._namespaceName Is Nothing Then
                ' An explicit namespace element wins. Otherwise VB members fall back to the
                ' project's RootNamespace, and C# members get an empty string.
                Me._namespaceName = String.Empty
                If (Me.Namespac Is Nothing) = False Then
                    Me._namespaceName = Me.Namespac.FullName
                Else
                    Try
                        If Me.IsVisualBasic Then
                            ' The root namespace is read from the project properties. An
                            ' ArgumentException or any other failure leaves the empty string
                            ' already cached.
                            Me._namespaceName = CStr(Me.ContainingItem.ContainingProject.Properties.Item("RootNamespace").Value)
                        Else
                            Me._namespaceName = String.Empty
                        End If
                    Catch argEx As ArgumentException
                    Catch ex As Exception
                    End Try
                End If
            End If
            Return Me._namespaceName
        End Get
    End Property

    Protected Friend Overridable ReadOnly Property Accessibility() As vsCMAccess
        Get
            ' The base accessibility is the default from GetDefaultAccessibility, which is Public.
            ' Derived types override it with the real modifier.
            Return Me.GetDefaultAccessibility
        End Get
    End Property
#End Region

    '''<summary>
    '''Base class constructor.
    '''</summary>
    '''<param name="commentRepository"></param>
    '''<param name="projProfile"></param>
    Friend Sub New(ByVal commentRepository As CommentRepository, ByVal projProfile As ProjectProfile)
        ' Only the repository and project profile are fixed at construction. Everything else is
        ' read lazily from MemberElement and ParentElement, which callers set afterwards.
        _repository = commentRepository
        _projectProfile = projProfile
    End Sub

    Protected Function TrimDocTags(ByVal comm As String) As String
        Dim commentText As String
        ' Strips one <doc> wrapper and the line break next to each tag. For example, <doc> CRLF
        ' Text CRLF </doc> gives Text; text without the tags comes back only trimmed.
        commentText = comm.Trim
        If commentText.StartsWith("<doc>") Then
            commentText = commentText.Substring("<doc>".Length)
            If commentText.StartsWith(vbNewLine) Then commentText = commentText.Substring(vbNewLine.Length)
        End If
        If commentText.EndsWith("</doc>") Then
            commentText = commentText.Substring(0, commentText.Length - "</doc>".Length)
            If commentText.EndsWith(vbNewLine) Then commentText = commentText.Substring(0, commentText.Length - vbNewLine.Length)
        End If
        Return commentText
    End Function

    Protected Function WrapInDocTag(ByVal comm As String) As String
        ' Adds the wrapper that TrimDocTags removes again, with no line breaks added.
        Return "<doc>" & comm & "</doc>"
    End Function

    Friend Overridable Function GetThreadSafety(ByVal reader As IProjectDocumentation) As GenerationOptions
        ' Base result: no thread-safety information defined and no custom text. CompileBasicMacros
        ' turns these flags into empty macro values.
        Return New GenerationOptions() With {.IsDefined = False, .IsStatic = False, .IsInstance = False, .CustomText = String.Empty}
    End Function

    '''<summary>
    ''' Reads the comment summary. The value is cached after
    ''' the first call.
    '''</summary>
    Friend Function ReadSummary(Optional ByVal reader As IProjectDocumentation = Nothing) As String
        Dim summary As String
        Try
            ' A reader passed in by the caller is reused, so several sections can be read from one
            ' parsed comment. An exception returns an empty string without caching it.
            If Not Me.CachedSummary Is Nothing Then
                summary = Me.CachedSummary
            Else
                summary = String.Empty
                If reader Is Nothing Then
                    reader = Me.CreateCommentReader
                End If
                ' GetSummary is the reader call that supplies the summary text. A Nothing
                ' result is stored as an empty string, so the value is cached either way.
                summary = reader.GetSummary
                If summary Is Nothing Then
                    summary = String.Empty
                End If
                Me.CachedSummary = summary
            End If
        Catch exception As Exception
            summary = String.Empty
        End Try
        Return summary
    End Function

    Friend Function GetTypeParamLinks(Optional ByVal reader As IProjectDocumentation = Nothing) As EntryCollection
        Dim links As EntryCollection
        Try
            If Not Me.TypeParamLinks Is Nothing Then
                links = Me.TypeParamLinks
            Else
                links = New EntryCollection
                ' When no reader was given, a new one is bound to this member's current comment
                ' lines. An exception returns an empty collection without caching it, so a later
                ' call tries again.
                If reader Is Nothing Then
                    reader = Me.CreateCommentReader
                    reader.CommentLines = Me.CommentLines
                    reader.Member = Me
                End If
                links = reader.GetTypeParams
                If links Is Nothing Then
                    links = New EntryCollection
                End If
                Me.TypeParamLinks = links
            End If
        Catch exception As Exception
            links = New EntryCollection
        End Try
        Return links
    End Function

    '''<summary>
    ''' Gets the unmodified list of parameters.
    '''</summary>
    Friend Function GetParameterLinks(Optional ByVal reader As IProjectDocumentation = Nothing) As EntryCollection
        Dim links As EntryCollection
        Try
            ' Parameter entries are cached under the same rules as the type parameters.
            ' GenerateXMLdoc clears the cache after reading with an enabled reader.
            If Not Me.Parameters Is Nothing Then
                links = Me.Parameters
            Else
                links = New EntryCollection
                If reader Is Nothing Then
                    reader = Me.CreateCommentReader
                End If
                links = reader.GetParams
                If links Is Nothing Then
                    links = New EntryCollection
                End If
                Me.Parameters = links
            End If
        Catch exception As Exception
            links = New EntryCollection
        End Try
        Return links
    End Function

    '''<summary>
    ''' Gets a new instance of the comment reader according to the
    ''' comment type.
    '''</summary>
    Friend Function CreateCommentReader() As IProjectDocumentation
        Dim reader As IProjectDocumentation
        ' The Chm format means XML doc comments and gets XmlCommentReader; every other format gets
        ' CommentTagReader. The reader is bound to CommentLines as they are now, so
        ' ParseExistingComment must run first for the reader to see the existing comment and for
        ' CommentFormat to match it.
        If (Me.CommentFormat = OutputFormat.Chm) Then
            reader = New XmlCommentReader(Me.ProjectSettings, Me.UserPreferences, Me.Repository)
        Else
            reader = New CommentTagReader(Me.ProjectSettings, Me.UserPreferences, Me.Repository)
        End If
        reader.CommentLines = Me.CommentLines
        reader.Member = Me

        Return reader
    End Function

    Protected Friend Overridable Function GetInheritedComment() As CommentInfo
        ' Base default: an empty comment, meaning there is nothing to inherit.
        Return New CommentInfo
    End Function

    Friend Shared Sub InsertDescription(ByVal dteApplication As DTE)
        ' Finds the member under the caret, parses its existing comment so that ReadSummary has
        ' text, and turns the summary into a Description attribute.
        Dim selection As TextSelection = CType(dteApplication.ActiveDocument.Selection, TextSelection)
        Dim activePoint As EditPoint = selection.ActivePoint.CreateEditPoint
        Dim member As CodeMember2 = CodeMember2.FindMemberAtPoint(activePoint)
        Dim content As String = Nothing
        Try
            member.CommentLines = CommentBlockReader.StripCommentPrefixes(member.ParseExistingComment, member.XmlCommentLinePrefix, member.CommentFormat)
            content = member.ReadSummary(Nothing)
            ' One trailing CR is dropped, other CRs and $EOL$ markers become spaces, and each
            ' double quote is escaped for the string literal of the member's language. For
            ' example, He said "hi" becomes He said ""hi"" in VB and He said \"hi\" in C#,
            ' where a backslash is doubled too.
            If content.EndsWith(vbCr) Then
                content = Left(content, Len(content) - 1)
            End If
            content = content.Replace(vbCr, " ")
            content = content.Replace("$EOL$", " ")
            If member.IsVisualBasic Then
                content = content.Replace("""", """""")
            Else
                content = content.Replace("\", "\\").Replace("""", "\""")
            End If
        Catch exception As Exception
        End Try
        ' Attribute syntax differs by language, so insertion is split here. If anything above
        ' failed, content may still be Nothing, which concatenates as empty text in the attribute.
        If member.IsVisualBasic = False Then
            member.InsertDescriptionCs(content, True)
        Else
            member.InsertDescriptionVb(content, True)
        End If
    End Sub

    '''<summary>
    '''Inserts the description attribute for VB code element
    '''</summary>
    '''<param name="desc">the description of the code element</param>
    Friend Sub InsertDescriptionVb(ByVal desc As String, Optional ByVal selectText As Boolean = True)
        Dim attribute As String = String.Empty
        Dim addedLines As Integer = 0
        ' The statement start is found by walking back over continued lines. The point is then
        ' moved past leading whitespace to the first word of the declaration.
        Dim statementStart As EditPoint = Me.StartPoint.CreateEditPoint
        statementStart.MoveToAbsoluteOffset(Me.StartPoint.AbsoluteCharOffset)
        statementStart.MoveToLineAndOffset(FindStatementStartLine(statementStart, statementStart.Line, Me), 1)
        If Char.IsWhiteSpace(statementStart.GetText(1), 0) Then
            statementStart.WordRight()
        End If
        ' A new attribute is inserted only when no Description attribute exists. Otherwise the
        ' method only places the caret inside the existing one.
        If Me.FindAttribute("System.ComponentModel.DescriptionAttribute") Is Nothing Then
            Try
                ' The undo context groups the edits, so one Undo removes them together. A failure
                ' to open it is ignored, and the edits still run.
                Me.DteApp.UndoContext.Open("Insert Description Attribute", False)
            Catch
            End Try
            Try
                ' Two forms are built. Without attributes,
                ' <System.ComponentModel.Description("x")> _, a line break and the indent go
                ' before the declaration. With attributes, ", _", a line break, the indent and the
                ' Description text go just before the closing ">", so <Serializable()> Public
                ' Class A becomes <Serializable(), _ then System.ComponentModel.Description("x")>
                ' Public Class A on the next line.
                If Me.Attributes.Count > 0 Then
                    attribute = ", _" & vbCrLf & "vbdocmanIndentX@#$"
                    addedLines += 1
                Else
                    attribute = "<"
                End If
                attribute &= "System.ComponentModel.Description("""
                attribute = attribute & desc & """)"
                If Me.Attributes.Count = 0 Then attribute &= "> _" & vbCrLf & "vbdocmanIndentX@#$"
                ' Insert into the start point of the method
                Dim lastAttributeEndPoint As EditPoint = Me.StartPoint.CreateEditPoint
                lastAttributeEndPoint = statementStart.CreateEditPoint
                If Me.Attributes.Count > 0 Then
                    ' Attribute cannot be in the same line after another attribute.
                    ' We must find the end of our attribute.
                    ' VB does not support inline comment in an attribute, so we
                    ' will find string delimiter parity.
                    Dim quoteCount As Integer = 0
                    ' Scans forward to the first ">" outside quotes: a ">" after an odd number of
                    ' double quotes lies inside a string argument and is skipped. The scan never
                    ' passes EndPoint.
                    While Me.EndPoint.GreaterThan(lastAttributeEndPoint)
                        Dim ch As String = lastAttributeEndPoint.GetText(1)
                        If ch.Equals(">") And (quoteCount Mod 2 = 0) Then Exit While
                        If ch.Equals("""") Then quoteCount += 1
                        lastAttributeEndPoint.CharRight(1)
                    End While
                End If
                ' The indent is the leading blank part of the line that holds the insertion point.
                ' It replaces the vbdocmanIndentX@#$ token, so the new line lines up with the
                ' declaration.
                Dim declLine As String = CodeMember2.GetLineText(lastAttributeEndPoint.Line, lastAttributeEndPoint)
                Dim vbDeclIndent As String = StringHelper.TrimLeadingBlanks(declLine)
                Dim vbDeclIndentPref As String = declLine.Substring(0, declLine.Length - vbDeclIndent.Length)
                attribute = attribute.Replace("vbdocmanIndentX@#$", vbDeclIndentPref)
                lastAttributeEndPoint.Insert(attribute)
                ' StartPoint is reset from the insertion point, so the cached start follows the
                ' edited text.
                Me.StartPoint = lastAttributeEndPoint
                Dim formatEnd As EditPoint = statementStart.CreateEditPoint

                formatEnd.MoveToAbsoluteOffset(statementStart.AbsoluteCharOffset)
                ' Formatting runs from the statement start over addedLines + 1 lines, which covers
                ' the attribute lines and the declaration line.
                formatEnd.MoveToLineAndOffset(formatEnd.Line + addedLines + 1, 1)

                statementStart.SmartFormat(formatEnd)
            Catch
            End Try
            Try
                Me.DteApp.UndoContext.Close()
            Catch
            End Try
        End If
        Try
            ' Searches forward for "Description(" and falls back to "(". The point then lands
            ' after the parenthesis and moves one more character if a quote follows, so the caret
            ' sits at the first character of the description text.
            If selectText Then
                Dim descriptionPoint As EditPoint = statementStart.CreateEditPoint
                Dim descriptionPointEnd As EditPoint = descriptionPoint.CreateEditPoint
                Dim tags As TextRanges = Nothing
                ' FindPattern leaves the end of the match in descriptionPointEnd, and that end
                ' point becomes the new caret position.
                If Not descriptionPoint.FindPattern("Description(", vsFindOptions.vsFindOptionsMatchCase, descriptionPointEnd, tags) Then
                    tags = Nothing
                    If descriptionPoint.FindPattern("(", vsFindOptions.vsFindOptionsMatchCase, descriptionPointEnd, tags) Then
                        descriptionPoint = descriptionPointEnd
                    End If
                Else
                    descriptionPoint = descriptionPointEnd
                End If
                If descriptionPoint.GetText(1).Equals("""") Then
                    descriptionPoint.CharRight(1)
                End If
                descriptionPoint.TryToShow(vsPaneShowHow.vsPaneShowAsIs)
                Dim selection As TextSelection = CType(descriptionPoint.DTE.ActiveDocument.Selection, TextSelection)
                selection.MoveToLineAndOffset(descriptionPoint.Line, descriptionPoint.LineCharOffset, False)
            End If
        Catch
        End Try
    End Sub

    '''<summary>
    '''Inserts the description attribute for C# code element
    '''</summary>
    '''<param name="desc">the description of the code element</param>
    Friend Sub InsertDescriptionCs(ByVal desc As String, Optional ByVal selectText As Boolean = True)
        Dim attribute As String = String.Empty
        Dim addedLines As Integer = 0
        Dim statementStart As EditPoint = Me.StartPoint.CreateEditPoint
        statementStart.MoveToAbsoluteOffset(Me.StartPoint.AbsoluteCharOffset)
        statementStart.MoveToLineAndOffset(FindStatementStartLine(statementStart, statementStart.Line, Me), 1)
        ' Same statement-start search as the VB version, moving past leading whitespace to the
        ' first word.
        If Char.IsWhiteSpace(statementStart.GetText(1), 0) Then
            statementStart.WordRight()
        End If
        If Me.FindAttribute("System.ComponentModel.DescriptionAttribute") Is Nothing Then
            Try
                Me.DteApp.UndoContext.Open("Insert Description Attribute", False)
            Catch
            End Try
            Try
                ' The C# attribute always gets its own bracket pair on its own line, even when
                ' other attributes exist. For example, [System.ComponentModel.Description("Adds
                ' two numbers")] is followed by a line break and the declaration's indent.
                attribute = "[System.ComponentModel.Description("""
                attribute = attribute & desc & """)]"
                attribute &= vbCrLf & "vbdocmanIndentX@#$"

                Dim lastAttributeEndPoint As EditPoint = Me.StartPoint.CreateEditPoint
                lastAttributeEndPoint = statementStart.CreateEditPoint
                Dim declLine As String = CodeMember2.GetLineText(lastAttributeEndPoint.Line, lastAttributeEndPoint)
                Dim indent As String = StringHelper.TrimLeadingBlanks(declLine)
                Dim indentPrefix As String = declLine.Substring(0, declLine.Length - indent.Length)
                attribute = attribute.Replace("vbdocmanIndentX@#$", indentPrefix)
                lastAttributeEndPoint.Insert(attribute)
                Me.StartPoint = lastAttributeEndPoint
                Dim formatEnd As EditPoint = statementStart.CreateEditPoint

                formatEnd.MoveToAbsoluteOffset(statementStart.AbsoluteCharOffset)
                ' addedLines stays 0 here, so formatting covers the new attribute line and the
                ' declaration line below it.
                formatEnd.MoveToLineAndOffset(formatEnd.Line + addedLines + 1, 1)

                statementStart.SmartFormat(formatEnd)
            Catch
            End Try
            Try
                Me.DteApp.UndoContext.Close()
            Catch
            End Try
        End If
        Try
            If selectText Then
                Dim descriptionPoint As EditPoint = statementStart.CreateEditPoint
                Dim descriptionPointEnd As EditPoint = descriptionPoint.CreateEditPoint
                Dim tags As TextRanges = Nothing
                If Not descriptionPoint.FindPattern("Description(", vsFindOptions.vsFindOptionsMatchCase, descriptionPointEnd, tags) Then
                    tags = Nothing
                    If descriptionPoint.FindPattern("(", vsFindOptions.vsFindOptionsMatchCase, descriptionPointEnd, tags) Then
                        descriptionPoint = descriptionPointEnd
                    End If
                Else
                    descriptionPoint = descriptionPointEnd
                End If
                If descriptionPoint.GetText(1).Equals("""") Then
                    descriptionPoint.CharRight(1)
                End If
                descriptionPoint.TryToShow(vsPaneShowHow.vsPaneShowAsIs)
                Dim selection As TextSelection = CType(descriptionPoint.DTE.ActiveDocument.Selection, TextSelection)
                selection.MoveToLineAndOffset(descriptionPoint.Line, descriptionPoint.LineCharOffset, False)
            End If
        Catch
        End Try
    End Sub

    '''<summary>
    '''Inserts the generated comment for the code element at the cursor.
    '''</summary>
    '''<param name="dteApplication"></param>
    Friend Shared Sub InsertComment(ByVal dteApplication As DTE)
        Dim member As CodeMember2
        Dim activePoint As EditPoint
        Dim selection As TextSelection = CType(dteApplication.ActiveDocument.Selection, TextSelection)
        activePoint = selection.ActivePoint.CreateEditPoint
        ' The member is found at the caret through a temporary repository, and its generated
        ' comment is inserted above its declaration.
        member = CodeMember2.FindMemberAtPoint(activePoint)
        member.InsertCommentAtCursor()
    End Sub

    '''<summary>
    '''Inserts the generated comment of this code element.
    '''</summary>
    Friend Sub InsertCommentAtCursor()
        ' BuildCommentLines returns an empty list while the repository is enabled, so the flag is
        ' cleared for the call and set again afterwards.
        Me.Repository.IsEnabled = False
        Me.InsertCommentLines(Me.BuildCommentLines(True), True)
        Me.Repository.IsEnabled = True
    End Sub

    '''<summary>
    '''Inserts the comment lines before the declaration of the code element.
    '''</summary>
    '''<param name="lines"></param>
    '''<param name="placeCursor"></param>
    Friend Sub InsertCommentLines(ByVal lines As LineList, Optional ByVal placeCursor As Boolean = True)
        Try
            Me.DteApp.UndoContext.Open("Insert Comment", False)
        Catch
        End Try
        Try
            If Me.UsesDteDocComment Then
                ' Triple slash comments should be inserted as one block -
                ' just insert the comment "as it is".
                Dim strComment As String = String.Empty
                Dim strDteDoc As String = Me.DteDocComment
                If (strDteDoc.Length > 0) Then
                    ' An existing DTE doc comment is kept at the top, and the new lines follow it.
                    strComment = strComment & strDteDoc & vbCrLf
                End If
                strComment &= lines.Join(vbCrLf)
                ' Keep only the first cursor marker.
                Dim cursorPos As Integer = strComment.IndexOf(CommentSettings2.CursorPlaceholder)
                If cursorPos >= 0 Then
                    ' With the marker written as M, the text aMbMc keeps the first M and becomes
                    ' aMbc.
                    strComment = strComment.Substring(0, cursorPos + CommentSettings2.CursorPlaceholder.Length) & _
                      strComment.Substring(cursorPos + CommentSettings2.CursorPlaceholder.Length).Replace(CommentSettings2.CursorPlaceholder, String.Empty)
                End If
                Me.InsertDteDocComment(strComment, placeCursor)
            Else
                Dim lineCount As Integer = 0
                Dim strXmlComment As String = String.Empty
                For Each line As String In lines
                    ' Each line gets the configured prefix and one space. With the prefix ''', the
                    ' line <summary> becomes ''' <summary>.
                    line = Me.XmlCommentLinePrefix & " " & line
                    strXmlComment = strXmlComment & line & vbCrLf
                    lineCount += 1
                Next
                ' Keep only the first cursor marker.
                Dim cursorPos As Integer = strXmlComment.IndexOf(CommentSettings2.CursorPlaceholder)
                If cursorPos >= 0 Then
                    strXmlComment = strXmlComment.Substring(0, cursorPos + CommentSettings2.CursorPlaceholder.Length) & _
                      strXmlComment.Substring(cursorPos + CommentSettings2.CursorPlaceholder.Length).Replace(CommentSettings2.CursorPlaceholder, String.Empty)
                End If
                ' Insert into the start point of the member
                Dim statementStart As EditPoint = Me.StartPoint.CreateEditPoint
                statementStart.MoveToAbsoluteOffset(Me.StartPoint.AbsoluteCharOffset)
                ' The insertion point is column 1 of the statement's first line, so the comment
                ' goes above every continued line of the declaration.
                statementStart.MoveToLineAndOffset(FindStatementStartLine(statementStart, statementStart.Line, Me), 1)
                Dim insertionPoint As EditPoint = Me.StartPoint.CreateEditPoint
                insertionPoint = statementStart.CreateEditPoint
                insertionPoint.Insert(strXmlComment)
                ' StartPoint is reset from the insertion point, so later work on this member
                ' starts from the edited text.
                Me.StartPoint = insertionPoint
                Dim insertionPointEnd As EditPoint = statementStart.CreateEditPoint
                insertionPointEnd.MoveToAbsoluteOffset(statementStart.AbsoluteCharOffset)
                ' SmartFormat spans lineCount lines from the statement start, which is the block
                ' just inserted, so the comment takes the code's indent.
                insertionPointEnd.MoveToLineAndOffset(insertionPointEnd.Line + lineCount, 1)
                statementStart.SmartFormat(insertionPointEnd)
                If placeCursor Then
                    Me.MoveCursorToMarker(statementStart, strXmlComment)
                End If
            End If
        Catch
        End Try
        Try ' to close the undo context in any case
            Me.DteApp.UndoContext.Close()
        Catch
        End Try
    End Sub

    '''<summary>
    '''Removes the cursor marker from the inserted text and moves
    '''the text cursor to its position.
    '''</summary>
    '''<param name="point"></param>
    '''<param name="insertedText"></param>
    Private Sub MoveCursorToMarker(ByVal point As EditPoint, ByVal insertedText As String)
        Try
            ' The search starts at the given point. FindPattern leaves cursorPoint at the start of
            ' the match and markerEnd at its end, so Delete removes exactly the marker and the
            ' caret goes where it stood. Without a marker, the caret goes to the point itself.
            Dim cursorPoint As EditPoint = point.CreateEditPoint
            cursorPoint.MoveToAbsoluteOffset(point.AbsoluteCharOffset)
            Dim markerEnd As EditPoint = Nothing
            If insertedText.Contains(CommentSettings2.CursorPlaceholder) Then
                Dim tags As TextRanges = Nothing
                If cursorPoint.FindPattern(CommentSettings2.CursorPlaceholder, vsFindOptions.vsFindOptionsMatchCase, markerEnd, tags) Then
                    cursorPoint.Delete(markerEnd)
                End If
            End If
            ' TryToShow scrolls the point into view before the selection moves, and moving with
            ' False leaves nothing selected.
            cursorPoint.TryToShow(vsPaneShowHow.vsPaneShowAsIs)
            Dim selection As TextSelection = CType(cursorPoint.DTE.ActiveDocument.Selection, TextSelection)
            selection.MoveToLineAndOffset(cursorPoint.Line, cursorPoint.LineCharOffset, False)
        Catch
        End Try
    End Sub

    '''<summary>
    '''Replaces existing xml comment block with another comment block
    '''</summary>
    '''<param name="lines"></param>
    '''<param name="placeCursor"></param>
    Friend Sub ReplaceComment(ByVal lines As LineList, Optional ByVal placeCursor As Boolean = True)
        Try
            Me.DteApp.UndoContext.Open("Replace Comment", False)
        Catch
        End Try
        If Me.UsesDteDocComment Then
            ' Triple-slash comments can be replaced only as a block.
            Dim strNewComment As String = lines.Join(vbCrLf)
            ' Keep only the first cursor marker.
            Dim cursorPos As Integer = strNewComment.IndexOf(CommentSettings2.CursorPlaceholder)
            If cursorPos >= 0 Then
                strNewComment = strNewComment.Substring(0, cursorPos + CommentSettings2.CursorPlaceholder.Length) & _
                  strNewComment.Substring(cursorPos + CommentSettings2.CursorPlaceholder.Length).Replace(CommentSettings2.CursorPlaceholder, String.Empty)
            End If
            Me.InsertDteDocComment(strNewComment, placeCursor)
        Else
            ' Delete the previous comment. If found, its start is used
            ' as the starting point of the replacement.
            Dim commentStartPoint As EditPoint = CommentBlockReader.DeleteDocComment(Me)
            If Not commentStartPoint Is Nothing Then
                Me.StartPoint = commentStartPoint
            End If
            Me.InsertCommentLines(lines, placeCursor)
        End If
        Try ' to close the undo context in any case
            Me.DteApp.UndoContext.Close()
        Catch
        End Try
    End Sub

    '''<summary>
    '''Inserts the triple slash comment block through the DTE comment.
    '''</summary>
    '''<param name="comment"></param>
    '''<param name="placeCursor"></param>
    Private Sub InsertDteDocComment(ByVal comment As String, ByVal placeCursor As Boolean)
        Try
            ' An empty comment on a member with no existing comment needs no edit, so the method
            ' returns before touching the selection.
            If comment.Length = 0 AndAlso Me.DteDocComment.Length = 0 Then
                ' Nothing to insert and nothing to replace.
                Return
            End If
            Dim sel As TextSelection = Me.StartPoint.Parent.Selection
            ' The anchor and active points are saved first, so the original selection can be
            ' restored when the caret should not move.
            Dim anchorStart As EditPoint = sel.AnchorPoint.CreateEditPoint
            Dim anchorEnd As EditPoint = sel.ActivePoint.CreateEditPoint
            ' A marker text is written as the doc comment so its place in the document can be
            ' found. Searching from the start of the document gives the absolute offset of the
            ' block, and the real comment is then written in its place.
            Me.DteDocComment = "@COMMENT STARRRRT@"
            Me.DteDocComment = "@COMMENT STARRRRT@"
            ' Find the position where the comment starts by searching for the marker.
            Dim markerPoint As EditPoint = Me.StartPoint.CreateEditPoint
            markerPoint.StartOfDocument()
            Dim commentStartPos As Integer
            Dim markerEnd As EditPoint = Nothing
            Dim tags As TextRanges = Nothing
            ' FindPattern leaves markerPoint at the start of the match, so markerPoint then gives
            ' the absolute offset where the comment block begins.
            markerPoint.FindPattern("@COMMENT STARRRRT@", vsFindOptions.vsFindOptionsMatchCase, markerEnd, tags)
            commentStartPos = markerPoint.AbsoluteCharOffset
            ' Insert the documentation block
            Me.DteDocComment = comment
            If (placeCursor = False) Then
                ' Restore the original selection
                sel.MoveToAbsoluteOffset(anchorStart.AbsoluteCharOffset, False)
                sel.SwapAnchor()
                sel.MoveToAbsoluteOffset(anchorEnd.AbsoluteCharOffset, True)
                sel.ActivePoint.TryToShow(vsPaneShowHow.vsPaneShowAsIs)
                Return
            End If
            ' The cursor search starts at the offset where the block begins, so the first marker
            ' inside the new comment is the one found.
            markerPoint.MoveToAbsoluteOffset(commentStartPos)
            Me.MoveCursorToMarker(markerPoint, comment)
        Catch
        End Try
    End Sub

    '''<summary>
    '''Builds the comment lines of the code element.
    '''</summary>
    '''<param name="keepCursorMarker"></param>
    Friend Function BuildCommentLines(Optional ByVal keepCursorMarker As Boolean = False) As LineList
        ' While the repository's IsEnabled is True, an empty list is returned;
        ' InsertCommentAtCursor clears the flag before calling.
        If Me.Repository.IsEnabled Then
            Return New LineList
        End If
        Dim result As LineList
        Dim generated As LineList = Me.GenerateXmlComment
        result = New LineList
        If (generated Is Nothing) = False Then
            If keepCursorMarker Then
                result = generated
            Else
                Dim i As Integer
                ' LineList is 1-based. Without keepCursorMarker, every line has the cursor marker
                ' removed, so generated text used outside the editor carries none.
                For i = 1 To generated.Count
                    result.Add(generated(i).Replace(CommentSettings2.CursorPlaceholder, String.Empty))
                Next
            End If
        End If
        Return result
    End Function

    '''<summary>
    '''Generate xml-formatted doc comments
    '''</summary>
    Protected Friend Overridable Function GenerateXmlComment() As LineList
        Dim desc As String
        Dim result As LineList = Nothing
        Try
            ' The base comment is only a summary built from the Description attribute text. Each $
            ' is doubled, so Cost $5 becomes Cost $$5. An exception returns Nothing, which
            ' BuildCommentLines turns into an empty list.
            desc = Me.DescriptionText
            Dim comment As LineList = New LineList
            comment.Add("<summary>")
            comment.Add(desc.Replace("$", "$$"))
            comment.Add("</summary>")
            result = comment
        Catch
        End Try
        Return result
    End Function

    Protected Friend Overridable Function GenerateXMLdoc() As String
        Dim memberXml As String
        Try
            ' A member without a name produces no XML at all.
            If Me.Name.Length = 0 Then
                memberXml = String.Empty
                Return memberXml
            End If

            memberXml = String.Empty
            Dim builder As Text.StringBuilder
            Dim reader As IProjectDocumentation = Me.CreateCommentReader
            ' In Chm format the reader is enabled. The summary and parameter caches filled through
            ' it are cleared again below, so an enabled read does not stay cached.
            If (Me.CommentFormat = OutputFormat.Chm) Then
                reader.IsEnabled = True
            End If
            reader.CommentLines = Me.CommentLines
            reader.Member = Me
            ' Each element line ends with a bare CR. The member name attribute comes from
            ' TopicNameResolver.GetCrefKey.
            builder = New Text.StringBuilder("    <member name=""")
            builder.Append(TopicNameResolver.GetCrefKey(Me))
            builder.Append(""">")
            builder.Append(vbCr)
            Dim links As EntryCollection
            Dim paramText As String
            Dim text As String = Me.ReadSummary(reader)
            If reader.IsEnabled Then
                Me.CachedSummary = Nothing
            End If
            ' In the summary, a trailing CR is dropped, other CRs become spaces, and $EOL$ becomes
            ' a CR. For example, Adds$EOL$numbers followed by a CR becomes Adds, a CR, and
            ' numbers. Sections that are empty or only whitespace are left out.
            If text.EndsWith(vbCr) Then text = Left(text, Len(text) - 1)
            text = text.Replace(vbCr, " ")
            text = text.Replace("$EOL$", vbCr)
            If text.Trim.Length > 0 Then
                builder.Append("      <summary>")
                builder.Append(vbCr)
                builder.Append(text)
                builder.Append("</summary>")
                builder.Append(vbCr)
            End If
            text = reader.GetRemarks
            If text.Trim.Length > 0 Then
                builder.Append("      <remarks>")
                builder.Append(vbCr)
                builder.Append(text)
                builder.Append("</remarks>")
                builder.Append(vbCr)
            End If
            text = reader.GetReturns
            If text.Trim.Length > 0 Then
                ' Properties write their return text as <value>; every other member type writes
                ' <returns>.
                If (TypeOf Me Is PropertyDocumenter) = False Then
                    builder.Append("      <returns>")
                    builder.Append(vbCr)
                    builder.Append(text)
                    builder.Append("</returns>")
                    builder.Append(vbCr)
                Else
                    builder.Append("      <value>")
                    builder.Append(vbCr)
                    builder.Append(text)
                    builder.Append("</value>")
                    builder.Append(vbCr)
                End If
            End If
            links = reader.GetSeeAlso
            For Each link As DocReference In links
                builder.Append("      <seealso cref=""")
                ' If GetCrefKey fails for a link target, the link's own CrefName is written as the
                ' cref instead. The exception links below use the same fallback.
                Try
                    builder.Append(TopicNameResolver.GetCrefKey(link.Target))
                    builder.Append(""">")
                    builder.Append(vbCr)
                Catch
                    builder.Append(link.CrefName)
                    builder.Append(""">")
                    builder.Append(vbCr)
                End Try
                builder.Append(link.Label)
                builder.Append("</seealso>")
                builder.Append(vbCr)
            Next
            links = Me.GetParameterLinks(reader)
            If reader.IsEnabled Then
                Me.Parameters = Nothing
            End If

            For Each link As DocReference In links
                ' The parameter label is written without its parameter prefix, which
                ' StripParamPrefix removes.
                paramText = CommentTagReader.StripParamPrefix(link.Label, False)
                builder.Append("      <param name=""")
                builder.Append(link.ParameterName)
                builder.Append(""">")
                builder.Append(vbCr)
                builder.Append(paramText)
                builder.Append("</param>")
                builder.Append(vbCr)
            Next
            links = reader.GetExceptions
            For Each link As DocReference In links
                builder.Append("      <exception cref=""")
                Try
                    builder.Append(TopicNameResolver.GetCrefKey(link.Target))
                    builder.Append(""">")
                    builder.Append(vbCr)
                Catch
                    builder.Append(link.CrefName)
                    builder.Append(""">")
                    builder.Append(vbCr)
                End Try
                builder.Append(link.Label)
                builder.Append("</exception>")
                builder.Append(vbCr)
            Next
            builder.Append("    </member>")
            builder.Append(vbCr)
            memberXml = builder.ToString
        Catch
            memberXml = String.Empty
        End Try
        Return memberXml
    End Function

    '''<summary>
    ''' Adds links to any interesting lists to "see also" XML tag.
    ''' </summary>
    ''' <param name="list">A list of links to be added to.</param>
    Protected Function AppendInterestingLinks(ByVal list As LineList) As LineList
        Try
            ' The given list is extended in place and returned, for example with <seealso
            ' cref="T:Ns.Foo"/>, where the cref text comes from CrefName. On an exception the list
            ' is returned as far as it was filled.
            AppendInterestingLinks = list
            For Each link As DocReference In GetInterestingLinks()
                Dim seeAlsoLine As String = "<seealso cref="""
                seeAlsoLine &= link.CrefName
                seeAlsoLine &= """/>"
                list.Add(seeAlsoLine)
            Next
            AppendInterestingLinks = list
        Catch : End Try
    End Function

    Protected Friend Overridable Function GetInterestingLinks() As EntryCollection
        ' Clearing the repository's cached element list makes the first ResolveFullName call in
        ' this run, made through GetUsedObjects, rebuild the list, so it reflects the project as
        ' it is now.
        Me.Repository._cachedRepository = Nothing
        Dim links As EntryCollection = New EntryCollection
        Try

            ' Links come from four sources, each tagged with a qualifier, and are keyed by
            ' CrefName in this order. Each add has its own Try, so a failing add drops only that
            ' link.
            For Each link As DocReference In Me.GetImplements
                Try
                    link.Qualifier = "[implemented]"
                    links.AddWithKey(link, link.CrefName)
                Catch
                End Try
            Next

            For Each link As DocReference In Me.GetWhoImplements
                Try
                    link.Qualifier = "[implements]"
                    links.AddWithKey(link, link.CrefName)
                Catch
                End Try
            Next

            For Each link As DocReference In Me.GetTypesOfReturnAndArgs
                Try
                    link.Qualifier = "[parameter]"
                    links.AddWithKey(link, link.CrefName)
                Catch
                End Try
            Next

            For Each link As DocReference In Me.GetUsedObjects
                Try
                    link.Qualifier = "[used]"
                    links.AddWithKey(link, link.CrefName)
                Catch
                End Try
            Next
        Catch
        End Try
        Return links
    End Function

    '''<summary>
    ''' Finds a member by its name or by the end of its full name.
    '''</summary>
    '''<param name="memberName"></param>
    '''<param name="candidates"></param>
    Friend Shared Function FindMemberByName(ByVal memberName As String, ByVal candidates As CodeMemberCollection) As CodeMember2
        Dim found As CodeMember2 = Nothing
        Dim suffix As String
        Try
            ' An exact key lookup comes first, with an exception treated as not found. After that,
            ' the first candidate whose full name ends with "." plus the name wins, so Widget
            ' matches MyApp.Ui.Widget but not MyApp.OldWidget.
            found = candidates(memberName)
        Catch exception As Exception
        End Try
        If (found Is Nothing) Then
            suffix = ("." & memberName)
            For Each member As CodeMember2 In candidates
                If (member.FullName.EndsWith(suffix) = True) Then
                    found = member
                    Exit For
                End If
            Next
        End If
        Return found
    End Function

    Friend Function ResolveFullName(ByVal memberName As String) As String
        Dim member As CodeMember2
        Dim resolvedName As String = Nothing
        Try
            ' The project element list is built once and reused until GetInterestingLinks clears
            ' it. A name that matches no member gives Nothing.
            If Me.Repository._cachedRepository Is Nothing Then
                Me.Repository._cachedRepository = Me.Repository.CollectProjectElements(Me.DteApp)
            End If
            member = FindMemberByName(memberName, Me.Repository._cachedRepository)
            If member Is Nothing = False Then
                resolvedName = member.FullName
            End If
        Catch exception As Exception
        End Try
        Return resolvedName
    End Function

    Protected Friend Overridable Function GetImplements() As EntryCollection
        ' Base default: no implemented interfaces. Types that can implement override it.
        Return New EntryCollection
    End Function

    Protected Friend Overridable Function GetWhoImplements() As EntryCollection
        ' Base default: no implementers. Interface types override it.
        Return New EntryCollection
    End Function

    ''' <summary>
    ''' Joins continued lines in place: each run of continued lines is merged into its first slot
    ''' and the merged slots become empty, so the array keeps its length. For example, "Dim a = 1 +
    ''' _", "2", "x" becomes "Dim a = 1 + 2", "", "x".
    ''' </summary>
    Private Function JoinContinuedLines(ByVal text As String, ByVal delimiter As String, ByVal version As String) As String()
        Dim lines As String()
        Dim lastIndex, index As Integer
        Dim result As String() = Nothing
        Dim line As String
        Dim withSpace As Boolean
        Try
            lines = Split(text, delimiter)
            Dim startIndex As Integer = -1
            lastIndex = UBound(lines)
            For index = 0 To lastIndex
                line = StringHelper.TrimLeadingBlanks(lines(index))
                Dim nextLine As String
                If (index >= UBound(lines)) Then
                    nextLine = String.Empty
                Else
                    nextLine = StringHelper.TrimLeadingBlanks(lines(index + 1))
                End If
                If IsLineContinued(line, nextLine, version, withSpace) Then
                    ' A trailing " _" loses only the underscore, which keeps the space before it.
                    ' Other continuations get a space added when IsLineContinued asks for one.
                    If line.EndsWith(" _") Then
                        line = line.Substring(0, (line.Length - 1))
                    ElseIf withSpace Then
                        line = (line & " ")
                    End If
                    If (startIndex <> -1) Then
                        lines(startIndex) = (lines(startIndex) & line)
                        lines(index) = String.Empty
                    Else
                        lines(index) = line
                        startIndex = index
                    End If
                ElseIf (startIndex <> -1) Then
                    ' A line that does not itself continue closes the run: it is appended to the
                    ' first line of the run, and the run ends.
                    lines(startIndex) = (lines(startIndex) & line)
                    lines(index) = String.Empty
                    startIndex = -1
                End If
            Next
            result = lines
        Catch exception As Exception
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the text as one string with continued lines joined and the delimiter kept between
    ''' statements. For example, under version 10, "If a And", CRLF, "   b Then" becomes If a And b
    ''' Then. Lines outside a join keep their leading blanks, and empty input is returned unchanged.
    ''' </summary>
    Friend Shared Function JoinLines(ByVal text As String, ByVal delimiter As String, ByVal version As String) As String
        Dim joinedText As String = Nothing
        Dim withSpace As Boolean
        Try
            If text.Length = 0 Then
                joinedText = text
            Else
                joinedText = String.Empty
                Dim lines As String() = Split(text, delimiter)
                Dim index As Integer
                Dim line As String
                Dim joining As Boolean = False
                For index = 0 To UBound(lines)
                    line = StringHelper.TrimLeadingBlanks(lines(index))
                    Dim nextLine As String
                    If (index < UBound(lines)) Then
                        nextLine = StringHelper.TrimLeadingBlanks(lines(index + 1))
                    Else
                        nextLine = String.Empty
                    End If
                    If Not IsLineContinued(line, nextLine, version, withSpace) Then
                        If joining Then
                            joinedText = (joinedText & line)
                            joining = False
                        Else
                            joinedText = (joinedText & lines(index))
                        End If
                        If (index < UBound(lines)) Then
                            joinedText = (joinedText & delimiter)
                        End If
                    Else
                        ' The continued piece loses its underscore, or gains a space when
                        ' IsLineContinued reports a continuation with space, before it is
                        ' appended.
                        If Not line.EndsWith(" _") Then
                            If withSpace Then line = (line & " ")
                        Else
                            line = line.Substring(0, (line.Length - 1))
                        End If
                        If Not joining Then
                            joinedText = (joinedText & line)
                            joining = True
                        Else
                            joinedText = (joinedText & line)
                        End If
                    End If
                Next
            End If
        Catch exception As Exception
        End Try

        Return joinedText
    End Function

    '''<summary>
    ''' Returns objects declared in the source code of this code element.
    ''' </summary>
    Protected Friend Overridable Function GetUsedObjects() As EntryCollection
        Dim tmpMemberList As EntryCollection = Nothing
        Try
            tmpMemberList = New EntryCollection
            ' Reads the member's source and joins continued lines. The scan starts at index 1, so
            ' the first joined line is not examined.
            Dim sCode As String = Me.GetSourceCode
            Dim declCodeLines As String() = _
                Me.JoinContinuedLines(sCode, vbCrLf, Me.MemberElement.DTE.Version)
            For dA As Integer = 1 To UBound(declCodeLines)
                Dim sDecl As String
                Dim declItem As ParamInfo
                Dim sType As String
                Dim item As DocReference
                Dim iPos As Integer

                Dim declCodeLine As String = StringHelper.TrimLeadingBlanks(declCodeLines(dA))
                ' Test if code line is declaration
                If (declCodeLine.StartsWith("Dim ") = True) Then
                    sDecl = LTrim(Mid(declCodeLine, 5))
                ElseIf (declCodeLine.StartsWith("Private ") = True) Then
                    sDecl = LTrim(Mid(declCodeLine, 9))
                ElseIf (declCodeLine.StartsWith("Public ") = True) Then
                    sDecl = LTrim(Mid(declCodeLine, 8))
                ElseIf (declCodeLine.StartsWith("Static ") = True) Then
                    sDecl = LTrim(Mid(declCodeLine, 8))
                Else
                    sDecl = String.Empty ' If no declaration, set to empty string
                End If
                ' skip if no variable declaration found
                If Len(sDecl) = 0 Then Continue For

                ' get clean variables declaration
                sDecl = TrimTrailingComment(sDecl)
                ' Declarators are split at ", " outside quotes, and IndexOfOutsideQuotes is
                ' 1-based with 0 meaning not found. For "a As Foo, b As Bar" the comma is at 9, so
                ' Left gives a As Foo and Mid from 11 gives b As Bar.
                Do Until sDecl = String.Empty
                    ' get item of variable declarations list
                    iPos = StringHelper.IndexOfOutsideQuotes(sDecl, ", ", 1)
                    If iPos = 0 Then
                        ' last item of list found
                        declItem = New ParamInfo(sDecl, Me)
                        sDecl = String.Empty
                    Else
                        ' get first of multiple declarations
                        declItem = New ParamInfo(Left(sDecl, iPos - 1), Me)
                        sDecl = Mid(sDecl, iPos + 2)
                    End If
                    sType = declItem.TypeRef.FullNameWithSuffix
                    sType = Trim(sType)
                    ' Only type names that resolve to a member of the project are added, keyed by
                    ' the resolved full name. Framework types and unknown names give Nothing and
                    ' are skipped.
                    sType = ResolveFullName(sType)
                    If Not sType Is Nothing Then
                        item = New DocReference(Me.Repository)
                        item.CrefName = sType
                        tmpMemberList.AddWithKey(item, sType)
                    End If
                Loop
            Next
        Catch
        End Try
        Return tmpMemberList
    End Function

    '''<summary>
    ''' Returns objects of referenced return parameter and all arguments.
    ''' </summary>
    Protected Friend Overridable Function GetTypesOfReturnAndArgs() As EntryCollection
        ' Base default: no return or argument types. Derived types with parameters override it.
        Return New EntryCollection
    End Function

    '''<summary>
    ''' Force evaluation of properties to avoid errors later.
    '''</summary>
    Protected Friend Overridable Sub ComputeProperties()
        ' Reads every lazy property once, so each cache fills while the code model objects are
        ' still reachable; the locals are then discarded. GetSourceCode also fills
        ' _sourceCodeCache, which later needs no editor access.
        Dim isVb As Boolean = Me.IsVisualBasic
        Dim nameValue As String = Me.Name
        Dim fullNameValue As String = Me.FullName
        Dim kindValue As vsCMElement = Me.ElementKind
        Dim prjItem As ProjectItem = Me.ContainingItem
        Dim accessValue As vsCMAccess = Me.Accessibility
        Dim initExpr As String = Me.InitExpression
        Dim returnParam As ParamInfo = Me.ReturnTypeParameter
        Dim isOVrdl As Boolean = Me.IsOverridable
        Dim isOvrds As Boolean = Me.IsOverrides
        Dim isShdw As Boolean = Me.IsShadows
        Dim isShd As Boolean = Me.IsShared
        Dim notOvrd As Boolean = Me.IsNotOverridable
        Dim isMod As Boolean = Me.IsModule
        Dim isGen As Boolean = Me.IsGeneric
        Dim isMustOvrd As Boolean = Me.IsMustOverride
        Dim nmSps As CodeNamespace = Me.Namespac
        Dim rtNmSp As String = Me.NamespaceName
        Dim vsObs As String = Me.ObsoleteMessage
        Dim parentFullNameValue As String = Me.ParentFullName
        Dim parentKindValue As vsCMElement = Me.ParentKind
        Dim parentNameValue As String = Me.ParentName
        Dim pureNameValue As String = Me.PureName
        Dim startPointValue As EditPoint = Me.StartPoint
        Dim superClassId As String = Me.SuperClassCrefId
        Dim crefId As String = Me.UniqueCrefId
        Dim flags As String = Me.FlagsAttributeValue
        Dim endPointValue As EditPoint = Me.EndPoint
        Dim linkValue As String = Me.EncodedLink
        Dim description As String = Me.DescriptionText
        Dim attributeList As List(Of AttributeInfo) = Me.Attributes
        Me.GetSourceCode()
        Dim proto As String = Me.Prototype
        Dim defPrjItemPath As String = Me.FileNames

    End Sub

    Public Overrides Function ToString() As String
        Dim report As String = Nothing
        Try
            ' Builds a diagnostic report of the member's ID, type, accessibility, nesting, comment
            ' format and parsed comment lines. Parsing the comment also sets CommentFormat and
            ' HasComment. On failure, only the full name is reported.
            report = ("CodeMember: " & Me.UniqueCrefId & vbCrLf)
            report = (report & "  Type=" & TypeName(Me))
            report = (report & "  Accessibility=" & Me.AccessToText(Me.Accessibility) & vbCrLf)
            report = (report & "  Default Accessibility=" & Me.AccessToText(Me.GetDefaultAccessibility) & vbCrLf)
            report = (report & "  Is nested=" & CStr(Me.IsNested) & vbCrLf)
            report = (report & "  Comment type=" & CStr(CInt(Me.CommentFormat)) & vbCrLf)
            report = (report & "  Parsed comment=" & vbCrLf)
            Try
                For Each sVisibleLine As String In Me.ParseExistingComment
                    report = (report & "    " & sVisibleLine & vbCrLf)
                Next
            Catch
            End Try
        Catch
            Try
                report = "CodeMember: " & Me.FullName
            Catch
            End Try
        End Try
        Return report
    End Function

    '''<summary>
    ''' Decodes accessibility constants to string values.
    ''' </summary>
    Friend Function AccessToText(ByVal access As vsCMAccess) As String
        ' Uses VB keyword names: Project maps to Friend and ProjectOrProtected to Protected
        ' Friend. Any value not listed, Public included, gives Public.
        Select Case access
            Case vsCMAccess.vsCMAccessDefault
                Return "Default"
            Case vsCMAccess.vsCMAccessProject
                Return "Friend"
            Case vsCMAccess.vsCMAccessPrivate
                Return "Private"
            Case vsCMAccess.vsCMAccessProjectOrProtected
                Return "Protected Friend"
            Case vsCMAccess.vsCMAccessProtected
                Return "Protected"
            Case Else
                Return "Public"
        End Select
    End Function

    Protected Friend Overridable Function IsSubclassOf(ByVal superclass As String) As Boolean
        Return False
    End Function

    Friend Function IsWinFormClass() As Boolean
        If (Me._isWinFormClassChecked = False) Then
            ' The subclass test runs only once; both the answer and the fact that it was checked
            ' are cached.
            Me._isWinFormClass = Me.IsSubclassOf("System.Windows.Forms.Form")
            Me._isWinFormClassChecked = True
        End If
        Return Me._isWinFormClass
    End Function

    '''<summary>
    ''' Creates the code member of the appropriate derived type
    ''' for the code element.
    '''</summary>
    Friend Shared Function CreateFor(ByVal parent As CodeElement, ByVal child As CodeElement, ByVal commentRepository As CommentRepository, ByVal projProfile As ProjectProfile, Optional ByVal initialize As Boolean = True) As CodeMember2
        Dim result As CodeMember2 = Nothing
        Try
            Dim created As CodeMember2 = Nothing
            ' Chooses the wrapper type from the element kind and language. Kinds not listed return
            ' Nothing.
            Select Case child.Kind
                Case vsCMElement.vsCMElementClass
                    ' VB classes get ClassElement and C# classes get ClassDocModel. Modules
                    ' further down are mapped the same way.
                    If IsVbElement(child) Then
                        created = New ClassElement(commentRepository, projProfile)
                    Else
                        created = New ClassDocModel(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementFunction
                    Dim method As MethodMember
                    If Not IsVbElement(child) Then
                        ' C# operators get OperatorMethod and other C# functions MethodMember2. VB
                        ' functions get MethodMember, and VB operators OperatorMember.
                        If CType(child, CodeFunction).FunctionKind = vsCMFunction.vsCMFunctionOperator Then
                            method = New OperatorMethod(commentRepository, projProfile)
                        Else
                            method = New MethodMember2(commentRepository, projProfile)
                        End If
                    ElseIf CType(child, CodeFunction).FunctionKind <> vsCMFunction.vsCMFunctionOperator Then
                        method = New MethodMember(commentRepository, projProfile)
                    Else
                        method = New OperatorMember(commentRepository, projProfile)
                    End If
                    created = method
                    ' With initialize set, the elements are set on the method first, because
                    ' DeclarationWithoutParams reads them. A static C# function whose declaration
                    ' contains "extern " is then replaced with FunctionElement, and the elements
                    ' are set again below on whichever object was kept.
                    If initialize Then
                        method.MemberElement = child
                        method.ParentElement = parent
                        If Not IsVbElement(child) Then
                            Dim childFunction As CodeFunction2 = CType(child, CodeFunction2)
                            If childFunction.IsShared AndAlso method.DeclarationWithoutParams.IndexOf("extern ") >= 0 Then
                                created = New FunctionElement(commentRepository, projProfile)
                            End If
                        End If
                    End If
                Case vsCMElement.vsCMElementVariable
                    Try
                        ' Constants and enum members go to VariableElement2 for C# or
                        ' FieldDocElement for VB. Other variables go to FieldElement for C# or
                        ' VariableElement for VB. If the cast to CodeVariable2 fails,
                        ' VariableElement is used.
                        If Not (CType(child, CodeVariable2).ConstKind = vsCMConstKind.vsCMConstKindConst Or parent.Kind = vsCMElement.vsCMElementEnum) Then
                            If Not IsVbElement(child) Then
                                created = New FieldElement(commentRepository, projProfile)
                            Else
                                created = New VariableElement(commentRepository, projProfile)
                            End If
                        ElseIf Not IsVbElement(child) Then
                            created = New VariableElement2(commentRepository, projProfile)
                        Else
                            created = New FieldDocElement(commentRepository, projProfile)
                        End If
                    Catch
                        created = New VariableElement(commentRepository, projProfile)
                    End Try
                Case vsCMElement.vsCMElementProperty
                    If Not IsVbElement(child) Then
                        created = New PropertyMember(commentRepository, projProfile)
                    Else
                        created = New PropertyDocumenter(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementNamespace
                    created = New NamespaceDocElement(commentRepository, projProfile)
                Case vsCMElement.vsCMElementInterface
                    If Not IsVbElement(child) Then
                        created = New InterfaceElement2(commentRepository, projProfile)
                    Else
                        created = New InterfaceElement(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementDelegate
                    If Not IsVbElement(child) Then
                        created = New CodeFunction3(commentRepository, projProfile)
                    Else
                        created = New DelegateMember(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementEnum
                    If IsVbElement(child) Then
                        created = New EnumDocElement(commentRepository, projProfile)
                    Else
                        created = New CodeEnum2(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementStruct
                    If Not IsVbElement(child) Then
                        created = New StructElement(commentRepository, projProfile)
                    Else
                        created = New StructureDocElement(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementDeclareDecl
                    created = New MethodDocumentation(commentRepository, projProfile)
                Case vsCMElement.vsCMElementEventsDeclaration, vsCMElement.vsCMElementEvent
                    If IsVbElement(child) Then
                        created = New EventMember(commentRepository, projProfile)
                    Else
                        created = New EventElement(commentRepository, projProfile)
                    End If
                Case vsCMElement.vsCMElementModule
                    If IsVbElement(child) Then
                        created = New ClassElement(commentRepository, projProfile)
                    Else
                        created = New ClassDocModel(commentRepository, projProfile)
                    End If
                Case Else
                    Return Nothing
            End Select
            ' MemberElement is set before ParentElement, because the parent setter reads
            ' properties that depend on the member element. Any exception makes the function
            ' return Nothing.
            created.MemberElement = child
            created.ParentElement = parent
            result = created
        Catch
        End Try
        Return result
    End Function

    '''<summary>
    ''' Finds the code element at the edit point and creates the
    ''' code member of the appropriate derived type for it.
    '''</summary>
    '''<param name="point"></param>
    Friend Shared Function FindMemberAtPoint(ByVal point As EditPoint) As CodeMember2
        Dim memberFromPoint As CodeMember2 = Nothing
        Try
            ' Loads the active solution profile, the project's profile and the user preferences,
            ' then builds a temporary repository for this one lookup.
            Dim activeDoc As Document = point.DTE.ActiveDocument
            Dim prjToModify As Project = activeDoc.ProjectItem.ContainingProject
            Dim solProfile As SolutionProfile = SolutionProfileStore.LoadActiveProfile(point.DTE)
            Dim projProfile As ProjectProfile
            projProfile = New ProjectProfile
            ProjectSettings2.LoadProfileForProject(prjToModify, solProfile.GetProjectInfo(prjToModify).ProfileName, projProfile)

            Dim prefs As Preferences = ProfileSettings.LoadPreferences(point.DTE)
            Dim profiles As New List(Of ProjectProfile)
            profiles.Add(projProfile)
            Dim converter As ITextConverter = New FileHost
            Dim tempRepository As New CommentRepository(point.DTE, profiles, New TopicCollection, prefs, converter)
            ' The temporary repository stays disabled during the lookup, then is enabled and
            ' released again after it, whether or not the lookup inside succeeded.
            tempRepository.IsEnabled = False
            Try
                Dim projItem As ProjectItem = activeDoc.ProjectItem
                Dim fileCodeModel As FileCodeModel = DteProjectHelper.GetFileCodeModel(projItem)
                Dim prefix As String = Nothing
                ' A web site item may have no code model until it is loaded. For the listed
                ' extensions, the item is loaded through VsWebSite and its code model read again.
                If (fileCodeModel Is Nothing = True) Then
                    Dim fileName As String = projItem.FileNames(1S)
                    If fileName.EndsWith(".aspx") Or fileName.EndsWith(".vb") Or fileName.EndsWith(".cs") Or fileName.EndsWith(".asax") Or fileName.EndsWith(".ascx") Or fileName.EndsWith(".ashx") Or fileName.EndsWith(".asmx") Or fileName.EndsWith(".master") Then
                        Try
                            CType(projItem.Object, VsWebSite.VSWebProjectItem).Load()
                            fileCodeModel = projItem.FileCodeModel
                        Catch
                        End Try
                    End If
                End If
                Dim memberLanguage As String = fileCodeModel.Language
                ' The XML comment prefix for the file's language is used to find the element the
                ' comment belongs to. Languages other than C# and VB give Nothing.
                If memberLanguage = EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp Then
                    prefix = prefs.xmlCommentLinePrefixCsharp
                Else
                    If memberLanguage <> EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB Then
                        Return Nothing
                    End If
                    prefix = prefs.xmlCommentLinePrefixVb
                End If
                Dim selection As TextSelection = CType(activeDoc.Selection, TextSelection)
                Dim activePoint As EditPoint = selection.ActivePoint.CreateEditPoint
                Dim memberCodeElement As CodeElement = CodeElementHelper.FindCommentTargetElement(activePoint, prefix)
                If (memberCodeElement Is Nothing = False) Then
                    ' The parent is the element that owns the target's collection. A top-level
                    ' element whose collection parent is not a code element becomes its own
                    ' parent, which ParentKind then treats as a namespace.
                    Dim memberParent As CodeElement = TryCast(memberCodeElement.Collection.Parent, CodeElement)
                    If (memberParent Is Nothing) Then
                        memberParent = memberCodeElement
                    End If
                    ' CreateFor runs with initialize False, so the extern check for C# functions
                    ' is skipped for members built here.
                    memberFromPoint = CreateFor(memberParent, memberCodeElement, tempRepository, projProfile, False)
                End If
            Catch
            End Try
            tempRepository.IsEnabled = True
            tempRepository.Release()
        Catch ex As Exception
        End Try
        Return memberFromPoint
    End Function

    Protected Overridable Function GetDefaultAccessibility() As vsCMAccess
        ' Base default accessibility. Derived types override it, and ToString reports it next to
        ' the actual value.
        Return vsCMAccess.vsCMAccessPublic
    End Function

    Protected Friend Overridable Function IsNested() As Boolean
        Dim shortName As String = Nothing
        Dim result As Boolean
        Try
            ' The namespace and the following dot are cut from the full name, and any dot left
            ' means nesting. For example, namespace MyApp and full name MyApp.Outer.Inner leave
            ' Outer.Inner, which is nested. With an empty namespace the short name stays Nothing,
            ' and the result is False.
            Dim nsName As String = Me.NamespaceName
            Dim memberFullName As String = Me.FullName

            If nsName.Length > 0 Then
                shortName = Mid(memberFullName, Len(nsName) + 2)
            End If

            If InStr(shortName, ".") <> 0 Then
                result = True
            Else
                result = False
            End If
        Catch
        End Try
        Return result
    End Function

    Friend Function ParseExistingComment() As LineList
        Dim lines As LineList = Nothing
        Try
            lines = New LineList
            ' If the read throws, lines is still the empty list created just before, so HasComment
            ' becomes False.
            lines = CommentBlockReader.ReadDocComment(Me)
            ' CommentFormat is taken from CommentBlockReader.LastCommentStyle after the read, so it
            ' changes which reader CreateCommentReader builds afterwards.
            Me.CommentFormat = CommentBlockReader.LastCommentStyle
        Catch
        End Try
        ' HasComment follows the number of lines read: any line counts as an existing comment.
        If lines.Count = 0 Then Me.HasComment = False Else Me.HasComment = True
        Return lines
    End Function

    Protected Friend Overridable Function GetTypeParamCollection() As TypeParamCollection
        ' Base returns the member's own collection, which starts empty. Generic member types
        ' override it with their declared parameters.
        Return Me._typeParams
    End Function

    Protected Friend Overridable Function GetParamCollection() As MemberEntryCollection
        Return New MemberEntryCollection
    End Function

    '''<summary>
    ''' Creates parameter list as language specific string representation.
    '''</summary>
    ''' <remarks>An empty string will be returned when the item has no params.</remarks>
    Protected Friend Overridable Function GetParamList() As String
        Return String.Empty
    End Function

    Friend Shared Function IsByRefParameter(ByVal parameter As CodeParameter2) As Boolean
        Select Case parameter.ParameterKind
            ' Both ref and out parameters count as passed by reference.
            Case vsCMParameterKind.vsCMParameterKindRef, vsCMParameterKind.vsCMParameterKindOut
                Return True
        End Select
        Return False
    End Function

    Friend Function GetTypeName(ByVal tp As CodeTypeRef) As String
        If (Me.IsVisualBasic = True) Then
            Return TypeReference.GetElementFullName(tp)
        Else
            Return TypeReference.GetElementFullName(tp)
        End If
    End Function

    ''' <summary>
    ''' VB and C# type references are rendered with different helpers, and the member is passed
    ''' along for context.
    ''' </summary>
    Friend Function GetTypeRefFullName(ByVal tp As CodeTypeRef, ByVal mi As CodeMember2) As String
        If (Me.IsVisualBasic = True) Then
            Return TypeReference.GetBraceFullName(tp, mi)
        Else
            Return CodeTypeRefInfo.GetBraceTypeName(tp, mi)
        End If
    End Function

    Friend Function GetElementTypeName(ByVal typeRef As CodeTypeRef) As String
        Dim innerType As CodeTypeRef
        Dim elementTypeName As String
        ' Array types are unwrapped to their innermost element type first. Any text up to and
        ' including the first space is then dropped, and only the part after it is kept.
        If (typeRef.TypeKind = vsCMTypeRef.vsCMTypeRefArray) Then
            innerType = typeRef
            Try
                Do While (innerType.TypeKind = vsCMTypeRef.vsCMTypeRefArray)
                    innerType = innerType.ElementType
                Loop
            Catch
            End Try
            elementTypeName = innerType.AsString
        Else
            elementTypeName = typeRef.AsString
        End If
        Dim index As Integer = elementTypeName.IndexOf(" "c)
        If (index >= 0) Then
            elementTypeName = elementTypeName.Substring((index + 1))
        End If
        Return elementTypeName
    End Function

    Friend Function FindAttribute(ByVal attributeName As String) As AttributeInfo
        Try
            ' The first pass looks for an exact full name, falling back to the short name when
            ' FullName throws.
            If (Not Me.Attributes Is Nothing) Then
                For Each info As AttributeInfo In Me.Attributes
                    Try
                        If info.FullName.Equals(attributeName) Then
                            Return info
                        End If
                    Catch
                        Try
                            If info.Name.Equals(attributeName) Then
                                Return info
                            End If
                        Catch
                        End Try
                    End Try
                Next
                ' The second pass drops a trailing Attribute (9 characters) and accepts any
                ' attribute whose full name ends the request. For example,
                ' System.ObsoleteAttribute becomes System.Obsolete, which ends with Obsolete, so
                ' an attribute written as Obsolete is found.
                If attributeName.EndsWith("Attribute") Then
                    attributeName = attributeName.Substring(0, attributeName.Length - 9)
                End If
                For Each info As AttributeInfo In Me.Attributes
                    If attributeName.EndsWith(info.FullName) Then
                        Return info
                    End If
                Next
            End If
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    '''<summary>
    ''' Creates the type text of the parameter as language specific
    ''' string representation.
    '''</summary>
    Friend Shared Function GetParamTypeText(ByVal parameter As CodeParameter, Optional ByVal openBracket As String = "(", Optional ByVal closeBracket As String = ")") As String
        ' Returns only the array suffix of the parameter's type, built with the given brackets,
        ' and not the type name itself. A failure gives an empty string.
        Dim arraySuffix As String = Nothing
        Try
            arraySuffix = String.Empty
            If IsVbElement(parameter.Parent) Then
                arraySuffix = TypeReference.BuildArraySuffix(parameter.Type, openBracket, closeBracket)
            Else
                arraySuffix = CodeTypeRefInfo.BuildArraySuffix2(parameter.Type, openBracket, closeBracket)
            End If
        Catch
        End Try
        Return arraySuffix
    End Function

    ''' <summary>
    ''' Creates parameter list as language specific string representation
    ''' used as a part of the ID and link of overloaded members.
    ''' </summary>
    ''' <returns>Comma delimited list without any leading/trailing spaces.</returns>
    ''' <remarks>An empty string will be returned when the item has no params.</remarks>
    Protected Friend Overridable Function GetCrefParamList() As String
        Return String.Empty
    End Function

    Protected Friend Overridable Function GetParamListShort() As String
        Return String.Empty
    End Function

    Protected Friend Overridable Function GetOverridenMember() As CodeMember2
        Return Nothing
    End Function

    Protected Friend Overridable Function ExistsOverloaded() As Boolean
        ' Scans every repository item for another member with the same full name. A match means
        ' the name is overloaded.
        Dim hasOverload As Boolean = False
        Dim strFullName As String = Me.FullName
        For Each member As CodeMember2 In Me.Repository.AllItems
            If (member.FullName.Equals(strFullName) = True AndAlso member IsNot Me) Then
                hasOverload = True
                Exit For
            End If
        Next
        Return hasOverload
    End Function

    '''<summary>
    ''' Adds the member into the external or inherited members collections
    '''</summary>
    '''<param name="reference"></param>
    Friend Sub RegisterLink(ByVal reference As DocReference)
        Try
            ' The key is lowercased only up to the parameter list, so GetValue(Int32) becomes
            ' getvalue(Int32). A key without "(" is lowercased whole.
            Dim key As String = reference.ExternalInfo.ShortNameWithParams
            Dim parenIndex As Integer = key.IndexOf("("c)
            If (parenIndex < 0) Then
                key = key.ToLower
            Else
                key = (key.Substring(0, parenIndex).ToLower & key.Substring(parenIndex))
            End If
            ' OverloadLinks is only filled when it has already been created. InterestingLinks
            ' always receives the link.
            If (Not Me.OverloadLinks Is Nothing) Then
                Me.OverloadLinks.AddWithKey(reference, key)
            End If
            Me.InterestingLinks.AddWithKey(reference, key)
        Catch
        End Try
    End Sub

    '''<summary>
    ''' Sets the macros that every member's topic shares: its names and links, the sections of
    ''' its comment, its declarations and its source code. The derived classes' Compile set
    ''' their own macros afterwards.
    '''</summary>
    Protected Sub CompileBasicMacros(ByVal template As TemplateExpander)
        ' One reader serves every comment section below, and the summary is read once. It feeds
        ' MEMBER-DESCRIPTION and decides whether source code is included. Flag macros are "y" when
        ' set and empty otherwise.
        Dim reader As IProjectDocumentation = Me.CreateCommentReader()
        Dim summary As String = Me.ReadSummary(reader)
        template.SetValue("MEMBER-NAME", Me.Name)
        template.SetValue("MEMBER-PURE-NAME", Me.PureName)
        template.SetValue("MEMBER-FULLNAME", Me.FullName)
        template.SetValue("MEMBER-LINK", Me.EncodedLink)
        template.SetValue("MEMBER-CREF", Me.CrefPrefix & Me.UniqueCrefId)
        template.SetValue("MEMBER-CREF-NOPREFIX-NOPARAMS", Me.UniqueCrefIdParameterless)
        ' When there is no parent element, MEMBER-PARENT is empty.
        template.SetValue("MEMBER-PARENT", If(Me.ParentElement Is Nothing, String.Empty, Me.ParentName))
        template.SetValue("MEMBER-PARENT-CREF", Me.ParentCrefLink)
        template.SetValue("MEMBER-NAMESPACE", Me.NamespaceName)
        template.SetValue("MEMBER-ASSEMBLY-NAME", Me.GetAssemblyLabel())
        template.SetValue("MEMBER-ASSEMBLY-VERSION", Me.GetAssemblyVersion())
        template.SetValue("MEMBER-IS-VB", If(Me.IsVisualBasic, "y", ""))
        template.SetValue("MEMBER-IS-CSHARP", If(Me.IsVisualBasic, "", "y"))
        template.SetValue("MEMBER-PUBLIC", If(Me.Accessibility = vsCMAccess.vsCMAccessPublic, "y", ""))
        template.SetValue("MEMBER-PRIVATE", If(Me.Accessibility = vsCMAccess.vsCMAccessPrivate, "y", ""))
        template.SetValue("MEMBER-FRIEND", If(Me.Accessibility = vsCMAccess.vsCMAccessProject, "y", ""))
        template.SetValue("MEMBER-PROTECTED", If(Me.Accessibility = vsCMAccess.vsCMAccessProtected, "y", ""))
        template.SetValue("MEMBER-PROTECTED-FRIEND", If(Me.Accessibility = vsCMAccess.vsCMAccessProjectOrProtected, "y", ""))
        template.SetValue("MEMBER-OBSOLETE", Me.ObsoleteMessage)
        template.SetValue("MEMBER-FLAGS-ATTRIBUTE", Me.FlagsAttributeValue)
        template.SetValue("MEMBER-DESCRIPTION", summary)
        template.SetValue("MEMBER-REMARKS", reader.GetRemarks())
        template.SetValue("MEMBER-EXAMPLE", reader.GetExample())
        template.SetValue("MEMBER-RETURN", reader.GetReturns())
        template.SetValue("MEMBER-VERSION", reader.GetVersion())
        template.SetValue("MEMBER-AUTHOR", reader.GetAuthor())
        template.SetValue("MEMBER-REVISION", reader.GetRevision())
        ' Thread-safety flags come from the overridable GetThreadSafety, which in the base class
        ' marks nothing as defined.
        Dim threadSafety As GenerationOptions = Me.GetThreadSafety(reader)
        template.SetValue("MEMBER-THREADSAFETY-DEFINED", If(threadSafety.IsDefined, "y", ""))
        template.SetValue("MEMBER-THREADSAFETY-STATIC", If(threadSafety.IsStatic, "y", ""))
        template.SetValue("MEMBER-THREADSAFETY-INSTANCE", If(threadSafety.IsInstance, "y", ""))
        template.SetValue("MEMBER-THREADSAFETY-CUSTOM", threadSafety.CustomText)
        template.SetObjectValue("PARAM-LIST", Me.GetParameterLinks(reader))
        template.SetObjectValue("TYPE-PARAM-LIST", reader.GetTypeParams())
        template.SetObjectValue("EXCEPTIONS-LIST", reader.GetExceptions())
        template.SetObjectValue("PERMISSIONS-LIST", reader.GetPermissions())
        template.SetObjectValue("USER-TAGS-LIST", reader.GetUserTags())
        template.SetObjectValue("SEE-LINK-LIST", reader.GetSeeAlso())
        template.SetObjectValue("IMPLEMENTS-LINK-LIST", Me.GetImplements())
        ' The link lists come from the repository, which finds this member's children and
        ' relatives by kind.
        Dim area As CommentRepository = Me.Repository
        template.SetObjectValue("NAMESPACES-LINK-LIST", area.GetNamespaceChildren(Me))
        template.SetObjectValue("OBJECTS-LINK-LIST", area.GetModuleMembers(Me))
        template.SetObjectValue("FORMS-LINK-LIST", area.GetFormMembers(Me))
        template.SetObjectValue("STDMODULES-LINK-LIST", area.GetNamespaceModules(Me))
        template.SetObjectValue("INTERFACES-LINK-LIST", area.GetInterfaceMembers(Me))
        template.SetObjectValue("STRUCTURES-LINK-LIST", area.GetStructureMembers(Me))
        template.SetObjectValue("ENUMS-LINK-LIST", area.GetEnumerationMembers(Me))
        template.SetObjectValue("DELEGATES-LINK-LIST", area.GetDelegateMembers(Me))
        template.SetObjectValue("CONSTRUCTORS-LINK-LIST", area.GetConstructorMembers(Me))
        template.SetObjectValue("PROPS-LINK-LIST", area.GetPropertyMembers(Me))
        template.SetObjectValue("ATTACHED-PROPS-LINK-LIST", area.GetAttachedPropertyMembers(Me))
        template.SetObjectValue("METHODS-LINK-LIST", area.GetMethodMembers(Me))
        template.SetObjectValue("EXTENSION-METHODS-LINK-LIST", area.GetExtensionMethodMembers(Me))
        template.SetObjectValue("EVENTS-LINK-LIST", area.GetEventMembers(Me))
        template.SetObjectValue("VARS-LINK-LIST", area.GetVariableMembers(Me))
        template.SetObjectValue("CONSTANTS-LINK-LIST", area.GetConstantMembers(Me))
        template.SetObjectValue("OVERLOAD-LINK-LIST", area.GetOverloadSet(Me))
        template.SetObjectValue("SUPERCLASSES-LINK-LIST", area.GetBaseClassMembers(Me))
        template.SetObjectValue("SUBCLASSES-LINK-LIST", area.GetDerivedClasses(Me))
        ' Each language declaration is set twice: once with its formatting markers, and once
        ' plain, through StripMarkers.
        template.SetValue("MEMBER-DECLARATION", Me.GetVbDeclaration())
        template.SetValue("MEMBER-CSHARP-DECLARATION", Me.GetCsharpDeclaration())
        template.SetValue("MEMBER-CPP-DECLARATION", Me.GetCppDeclaration())
        template.SetValue("MEMBER-CPP2-DECLARATION", Me.GetCpp2Declaration())
        template.SetValue("MEMBER-JSCRIPT-DECLARATION", Me.GetJScriptDeclaration())
        template.SetValue("MEMBER-DECLARATION-PLAIN", Me.StripMarkers(Me.GetVbDeclaration()))
        template.SetValue("MEMBER-CSHARP-DECLARATION-PLAIN", Me.StripMarkers(Me.GetCsharpDeclaration()))
        template.SetValue("MEMBER-CPP-DECLARATION-PLAIN", Me.StripMarkers(Me.GetCppDeclaration()))
        template.SetValue("MEMBER-CPP2-DECLARATION-PLAIN", Me.StripMarkers(Me.GetCpp2Declaration()))
        template.SetValue("MEMBER-JSCRIPT-DECLARATION-PLAIN", Me.StripMarkers(Me.GetJScriptDeclaration()))
        ' Whether source code is included depends on the project setting and, for setting 2, on a
        ' non-empty summary.
        template.SetValue("MEMBER-SOURCECODE", Me.GetSourceCodeIfNeeded(summary))
    End Sub

    '''<summary>
    ''' Always overriden in derived classes
    '''</summary>
    '''<param name="template"></param>
    Protected Friend Overridable Function Compile(ByVal template As TemplateExpander) As String
        ' Base result is the diagnostic report from ToString. Derived types produce their topic
        ' from the template instead.
        Return Me.ToString
    End Function

    Protected Friend Overridable Function GetNamespaceList() As EntryCollection
        Dim item As New EntryCollection
        Try
            ' Wraps the member's namespace in a NamespaceDocElement and returns it as a one-entry
            ' list keyed by its full name. A failure returns an empty list.
            Dim namespaceElement As NamespaceDocElement = New NamespaceDocElement(Me.Repository, Me.ProjectSettings)
            namespaceElement.MemberElement = CType(Me.Namespac, CodeElement)
            item.AddWithKey(New DocReference(namespaceElement, Me), namespaceElement.FullName)
        Catch
        End Try
        Return item
    End Function

    Friend Function GetAssemblyLabel() As String
        Dim label As String = String.Empty
        Try
            ' Builds text such as MyLib (in MyLib.dll) from the project's AssemblyName and
            ' OutputFileName properties. Without an assembly name the result is empty, and a
            ' missing output name leaves MyLib (in ).
            label = Me.ContainingItem.ProjectItems.ContainingProject.Properties.Item("AssemblyName").Value.ToString
        Catch
        End Try
        If (label.Length = 0) Then
            Return String.Empty
        End If
        label = (label & " (in ")
        Try
            label = (label & Me.ContainingItem.ProjectItems.ContainingProject.Properties.Item("OutputFileName").Value.ToString)
        Catch
        End Try
        label = (label & ")")
        Return label
    End Function

    '''<summary>
    ''' Returns assembly version without Build and Revision numbers.
    '''</summary>
    Friend Function GetAssemblyVersion() As String
        Dim version As String = String.Empty
        Try
            ' A wildcard version is cut one character before the star, dropping the dot too. For
            ' example, 1.0.* has the star at index 4, and Substring(0, 3) gives 1.0.
            version = Me.ContainingItem.ProjectItems.ContainingProject.Properties.Item("AssemblyVersion").Value.ToString
            Dim starIndex As Integer = version.IndexOf("*"c)
            If (starIndex >= 0) Then
                version = version.Substring(0, (starIndex - 1))
            End If
        Catch
        End Try
        Return version
    End Function

    Private Function GetSourceCodeIfNeeded(ByVal text As String) As String
        Dim sourceCode As String = String.Empty
        ' Setting 1 always includes the source code, and setting 2 includes it only when the
        ' summary text is non-empty. Any other value gives an empty string.
        Select Case Me.ProjectSettings.insertSourceGlobal
            Case 1
                sourceCode = Me.GetSourceCode
            Case 2
                If (Len(text) <> 0) Then sourceCode = Me.GetSourceCode
        End Select
        Return sourceCode
    End Function

    '''<summary>
    ''' Returns the complete source code of the code element.
    ''' Interface elements return only signature.
    '''</summary>
    Protected Friend Overridable Function GetSourceCode() As String
        Dim sourceCode As String = Nothing
        Try
            If Not Me._sourceCodeCache Is Nothing Then
                sourceCode = Me._sourceCodeCache
            Else
                ' get code element start and end EditPoint
                Dim elementStart As EditPoint = Me.StartPoint
                Dim elementEnd As EditPoint = Me.EndPoint

                ' EditPoint.GetLines excludes its end line, so the end point is moved one line
                ' down to include the element's last line. The result is cached, and a failure
                ' returns Nothing.
                elementEnd.LineDown(1)
                sourceCode = elementStart.GetLines(elementStart.Line, elementEnd.Line)
                sourceCode = Me.RemoveCommonIndent(sourceCode)
                Me._sourceCodeCache = sourceCode
            End If
        Catch
        End Try
        Return sourceCode
    End Function

    Private Function RemoveCommonIndent(ByVal sourceCode As String) As String
        ' Line breaks are first normalized to CR. Then the longest whitespace prefix shared by all
        ' non-blank lines is found and removed. For example, lines indented 8 and 4 spaces lose 4
        ' each, and blank lines become empty.
        sourceCode = sourceCode.Replace(vbCrLf, vbCr)
        Dim lines As String() = sourceCode.Split(vbCr(0))
        Dim indent As String = Nothing
        Dim pos As Integer
        For Each sourceCodeLine As String In lines
            ' TrimStart with an empty character array trims all whitespace, so the indent found
            ' includes both tabs and spaces.
            Dim trimmedLine As String = sourceCodeLine.TrimStart(New Char() {})
            If trimmedLine.Length > 0 Then
                Dim lineIndent As String = sourceCodeLine.Substring(0, sourceCodeLine.Length - trimmedLine.Length)
                If indent IsNot Nothing Then
                    Dim minLen As Integer
                    If lineIndent.Length < indent.Length Then
                        minLen = lineIndent.Length
                    Else
                        minLen = indent.Length
                    End If
                    pos = 0
                    ' Indents are compared character by character, so mixed tabs and spaces shrink
                    ' the shared prefix to the part that really matches.
                    While pos < minLen
                        If lineIndent(pos) <> indent(pos) Then Exit While
                        pos += 1
                    End While
                    indent = indent.Substring(0, pos)
                Else
                    indent = lineIndent
                End If
            End If
        Next
        For pos = 0 To lines.Length - 1
            ' Blank lines are emptied instead of shortened. They were skipped when measuring, so
            ' they may be shorter than the shared indent.
            If lines(pos).Trim.Length <= 0 Then
                lines(pos) = ""
            Else
                lines(pos) = lines(pos).Substring(indent.Length)
            End If
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    '''<summary>
    ''' Replaces lonely $MSDNLS$/$MSDNEL$, $LS$/$LE$, $EL$, $i$, $ii$, $b$ and $bb$
    ''' elements with empty string
    '''</summary>
    '''<param name="text">Text to remove the elements from</param>
    Friend Function StripMarkers(ByVal text As String) As String
        ' Removes every marker the regex matches and turns $EOL$ into CRLF. For example, Public
        ' $b$Sub$bb$ $LS$T:A$LE$Foo$EL$ becomes Public Sub Foo.
        Dim stripped As String = Me._markerRegex.Replace(text, "")
        stripped = stripped.Replace("$EOL$", vbCrLf)
        Return stripped
    End Function

    '''<summary>
    ''' Returns the language (Visual Basic) specific declaration
    ''' including access modifiers, attributes, inheritance and
    ''' implementation keywords.
    ''' </summary>
    Protected Friend Overridable Function GetVbDeclaration() As String
        Dim writer As VbDeclarationWriter
        Try
            If Me._vbDeclaration Is Nothing Then
                ' Each declaration is built by its writer only once and cached. An exception
                ' returns an empty string and leaves the cache empty for a retry.
                writer = New VbDeclarationWriter(Me)
                Me._vbDeclaration = writer.GetDeclaration
            End If
            Return Me._vbDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    '''<summary>
    ''' Returns the language (Visual Basic) specific one line declaration.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineVbDeclaration() As String
        Dim writer As VbDeclarationWriter
        Try
            If Me._oneLineVbDeclaration Is Nothing Then
                writer = New VbDeclarationWriter(Me)
                Me._oneLineVbDeclaration = writer.GetTitleText
            End If
            Return Me._oneLineVbDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    Friend Function GetOneLineDeclarationSafe() As String
        Try
            ' Wraps GetOneLineDeclaration so that any exception gives an empty string.
            ' GetOneLineDeclarationOrEmpty below does the same.
            Return Me.GetOneLineDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (Visual C#) specific declaration
    ''' including access modifiers, attributes, inheritance and
    ''' implementation keywords.
    ''' </summary>
    Protected Friend Overridable Function GetCsharpDeclaration() As String
        Dim writer As DeclarationWriter
        Try
            If Me._csharpDeclaration Is Nothing Then
                writer = New DeclarationWriter(Me)
                Me._csharpDeclaration = writer.GetDeclaration
            End If
            Return Me._csharpDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (Visual C#) specific one line declaration.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineCsharpDeclaration() As String
        Dim writer As DeclarationWriter
        Try
            If Me._oneLineCsharpDeclaration Is Nothing Then
                writer = New DeclarationWriter(Me)
                Me._oneLineCsharpDeclaration = writer.GetTitleText
            End If
            Return Me._oneLineCsharpDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    Friend Function GetOneLineDeclarationOrEmpty() As String
        Try
            Return Me.GetOneLineDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (Visual C++) specific declaration
    ''' including access modifiers, attributes, inheritance and
    ''' implementation keywords.
    ''' </summary>
    Protected Friend Overridable Function GetCppDeclaration() As String
        Dim writer As CppDeclarationWriter
        Try
            If Me._cppDeclaration Is Nothing Then
                writer = New CppDeclarationWriter(Me)
                Me._cppDeclaration = writer.GetDeclaration
            End If
            Return Me._cppDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (Visual C++) specific one line declaration.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineCppDeclaration() As String
        Dim writer As CppDeclarationWriter
        Try
            If Me._oneLineCppDeclaration Is Nothing Then
                writer = New CppDeclarationWriter(Me)
                Me._oneLineCppDeclaration = writer.GetTitleText
            End If
            Return Me._oneLineCppDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the second C++ flavour specific declaration
    ''' including access modifiers, attributes, inheritance and
    ''' implementation keywords.
    ''' </summary>
    Protected Friend Overridable Function GetCpp2Declaration() As String
        Dim writer As CppDeclarationBuilder
        Try
            If Me._cpp2Declaration Is Nothing Then
                writer = New CppDeclarationBuilder(Me)
                Me._cpp2Declaration = writer.GetDeclaration
            End If
            Return Me._cpp2Declaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the second C++ flavour specific one line declaration.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineCpp2Declaration() As String
        Dim writer As CppDeclarationBuilder
        Try
            If Me._oneLineCpp2Declaration Is Nothing Then
                writer = New CppDeclarationBuilder(Me)
                Me._oneLineCpp2Declaration = writer.GetTitleText
            End If
            Return Me._oneLineCpp2Declaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (JScript) specific declaration
    ''' including access modifiers, attributes, inheritance and
    ''' implementation keywords.
    ''' </summary>
    Protected Friend Overridable Function GetJScriptDeclaration() As String
        Dim writer As JScriptDeclarationWriter
        Try
            If Me._jscriptDeclaration Is Nothing Then
                writer = New JScriptDeclarationWriter(Me)
                Me._jscriptDeclaration = writer.GetDeclaration
            End If
            Return Me._jscriptDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the language (JScript) specific one line declaration.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineJScriptDeclaration() As String
        Dim writer As JScriptDeclarationWriter
        Try
            If Me._oneLineJScriptDeclaration Is Nothing Then
                writer = New JScriptDeclarationWriter(Me)
                Me._oneLineJScriptDeclaration = writer.GetTitleText
            End If
            Return Me._oneLineJScriptDeclaration
        Catch
            Return String.Empty
        End Try
    End Function

    '''<summary>
    ''' Returns the declaration statement of the code element as it
    ''' stands in the source code, without a trailing comment.
    ''' </summary>
    Protected Friend Overridable Function GetOneLineDeclaration() As String
        Dim declaration As String = String.Empty
        Try
            ' Reads the whole statement at StartPoint, with continued lines joined, and caches it.
            ' StartPoint returns a copy, so moving the point while reading leaves the cached start
            ' alone.
            If Me._oneLineDeclaration Is Nothing Then
                Dim point As EditPoint
                If Not Me.IsVisualBasic Then
                    point = Me.StartPoint
                    declaration = CodeMember2.ReadStatementText(point, Me)
                    Me._oneLineDeclaration = declaration
                Else
                    point = Me.StartPoint
                    declaration = CodeMember2.ReadStatementText(point, Me)
                    ' Only the VB text has its trailing comment cut here.
                    declaration = Me.TrimTrailingComment(declaration)
                    Me._oneLineDeclaration = declaration
                End If
            Else
                declaration = Me._oneLineDeclaration
            End If
        Catch
        End Try
        Return declaration
    End Function

    '''<summary>
    ''' Returns the code line without the trailing comment.
    '''</summary>
    '''<param name="codeLine"></param>
    Friend Function TrimTrailingComment(ByVal codeLine As String) As String
        ' IndexOfOutsideQuotes is 1-based and returns 0 when the prefix is absent, so a comment
        ' mark inside a string is ignored. For example, Dim x As Integer ' count has ' at 18, so
        ' Left keeps 17 characters and RTrim gives Dim x As Integer.
        Dim commentPos As Integer = StringHelper.IndexOfOutsideQuotes(codeLine, Me.SingleLineCommentPrefix, 1)
        Dim trimmed As String
        If (commentPos <= 0) Then
            trimmed = codeLine
        Else
            trimmed = Left(codeLine, (commentPos - 1))
        End If
        trimmed = RTrim(trimmed)
        Return trimmed
    End Function

    '''<summary>
    ''' Splits a VB declaration into lines
    '''</summary>
    '''<param name="declaration">The text to format</param>
    Friend Shared Function WrapVbSignature(ByVal declaration As String) As String
        Dim attributeBlock As String = String.Empty
        ' A leading attribute block up to the first ">" outside quotes is split off and later put
        ' back on its own line.
        declaration = StringHelper.TrimLeadingBlanks(declaration)
        Dim pos As Integer
        Dim limit As Integer
        Dim ch As String
        Dim depth As Integer
        If declaration.StartsWith("<") Then
            Dim attributeEnd As Integer = StringHelper.IndexOfOutsideQuotes(declaration, ">", 1)
            If (attributeEnd > 0) Then
                attributeBlock = Left(declaration, attributeEnd)
                declaration = Mid(declaration, (attributeEnd + 1))
                declaration = StringHelper.TrimLeadingBlanks(declaration)
            End If
        End If
        ' A non-empty parameter list is opened onto a new line. The matching ")" is found by
        ' counting nesting depth and moved to its own line, and every ", " starts a new indented
        ' line. For example, <Obsolete()> Public Sub F(a As Integer, b As String) becomes
        ' <Obsolete()> _, Public Sub F( _, then    a As Integer, _ and    b As String _, and
        ' finally ).
        pos = InStr(declaration, "(")
        If pos > 0 AndAlso Mid(declaration, pos, 2) <> "()" Then
            declaration = Replace(declaration, "(", "( _" & vbCr & "   ", 1, 1)
            depth = 1
            For pos = pos + 1 To Len(declaration)
                ch = Mid(declaration, pos, 1)
                If (ch = "(") Then
                    depth += 1
                ElseIf (ch = ")") Then
                    depth -= 1
                    If (depth = 0) Then Exit For
                End If
            Next
            ' VB's Replace with a start position returns only the text from that position on, so
            ' the part before it is put back with Left.
            declaration = Left(declaration, (pos - 1)) & Replace(declaration, ")", " _" & vbCr & ")", pos, 1)
        End If
        declaration = declaration.Replace(", ", ", _" & vbCr & "   ")
        If (attributeBlock.Length <> 0) Then
            declaration = (attributeBlock & " _" & vbCr & declaration)
        End If
        Return declaration
    End Function

    '''<summary>
    ''' Returns the statement that starts at the edit point,
    ''' with continued lines joined.
    '''</summary>
    '''<param name="point">Must be at the beginning of a line
    ''' in the code</param>
    Friend Shared Function ReadStatementText(ByVal point As EditPoint, ByVal member As CodeMember2) As String
        Dim withSpace As Boolean
        Dim range As SourceRange
        ' Non-VB documents take the statement from EditPointHelper's range, and the point is moved
        ' one character past its end.
        If (IsVbDocument(point) = False) Then
            range = EditPointHelper.CreateCommentBlock(point, member)
            point.MoveToAbsoluteOffset(range.EndPoint.AbsoluteCharOffset)
            point.CharRight(1)
            Return range.Text
        End If
        Dim lineNum As Integer
        Dim statement As String = String.Empty
        Dim line As String
        Dim nextLine As String
        Dim lastLine As Integer = point.Parent.EndPoint.Line
        ' The reading starts at the first line of the statement, even when the point lies on a
        ' later continued line.
        Dim startLine As Integer = CodeMember2.FindStatementStartLine(point, point.Line, member)
        point.MoveToLineAndOffset(startLine, 1)
        lineNum = startLine
        Do While (point.AtEndOfDocument = False)
            line = CodeMember2.GetLineText(lineNum, point)
            nextLine = String.Empty
            If (lineNum < lastLine) Then
                nextLine = CodeMember2.GetLineText((lineNum + 1), point)
            End If
            statement = (statement & StringHelper.TrimLeadingBlanks(line))
            point.LineDown(1)
            ' Each line is appended without its leading blanks, and the point moves down one line
            ' at a time. The first line that does not continue ends the statement, leaving the
            ' point on the next line.
            If (IsLineContinued(line, nextLine, member.DteApp.Version, withSpace) = False) Then
                Return statement
            End If
            If (line.EndsWith(" _") = False) Then
                If withSpace Then
                    statement = (statement & " ")
                End If
            Else
                ' For " _" only the underscore is removed from the joined text, keeping the space
                ' before it. For example, Public Sub F(a As Integer, _ and b As Integer) join to
                ' Public Sub F(a As Integer, b As Integer).
                statement = statement.Substring(0, (statement.Length - 1))
            End If
            lineNum = (lineNum + 1)
        Loop
        Return statement
    End Function

    '''<summary>
    '''Returns the number of the start line of the statement.
    '''</summary>
    Friend Shared Function FindStatementStartLine(ByVal point As EditPoint, ByVal line As Integer, ByVal member As CodeMember2) As Integer
        Dim withSpace As Boolean
        If IsVbDocument(point) Then
            For lineNum As Integer = line To 2 Step -1
                Dim previousLine As String = CodeMember2.GetLineText((lineNum - 1), point)
                Dim currentLine As String = CodeMember2.GetLineText(lineNum, point)
                If ContainsComment(previousLine) Or Not IsLineContinued(previousLine, currentLine, member.DteApp.Version, withSpace) Then
                    Return lineNum
                End If
            Next
            Return 1
        End If
        Return EditPointHelper.GetStartLine(point, line, member)
    End Function

    '''<summary>
    '''Tests if the line of code continues on the following line.
    '''</summary>
    '''<param name="line">Actual line of code</param>
    '''<param name="nextLine">Following line of code</param>
    '''<param name="version">Visual Studio version</param>
    '''<param name="continuesWithSpace">True if the lines are joined with a space</param>
    Private Shared Function IsLineContinued(ByVal line As String, ByVal nextLine As String, ByVal version As String, ByRef continuesWithSpace As Boolean) As Boolean
        line = line.TrimEnd(New Char() {})
        nextLine = nextLine.TrimStart(New Char() {})
        continuesWithSpace = False
        ' The Visual Studio version string is parsed with en-US number rules, so "10.0" reads
        ' correctly whatever the user's culture is. Version 10 and later allow implicit
        ' continuation; earlier versions accept only a trailing " _".
        Dim versionNumber As Double = Double.Parse(version, New CultureInfo("en-US", False).NumberFormat)
        If versionNumber >= 10.0 Then
            Dim endings As String() = New String() {" _", ",", "(", "{", "<%=", "&", "=", "&=", ":=", "+=", _
                "-=", "*=", "/=", "\=", "^=", "<<=", ">>=", "+", "-", "/", _
                "*", " Mod", "<>", "<", ">", "<=", ">=", "^", ">>", "<<", _
                " And", " AndAlso", " Or", " OrElse", " Like", " Xor", " Is", " IsNot", _
                ".", ".@", "...", " Aggregate", " Distinct", " From", " Group By", " Group Join", _
                " Join", " Let", " Order By", " Skip", " Skip While", " Take", " Take While", " Where", _
                " In", " Into", " On", " Ascending", " Descending"}
            Dim starts As String() = New String() {")", "}", "%>", ">", "Aggregate ", "Distinct ", "From ", "Group By ", _
                "Group Join ", "Join ", "Let ", "Order By ", "Skip ", "Skip While ", "Take ", "Take While ", "Where ", "In ", _
                "Into ", "On ", "Ascending ", "Descending "}
            ' A line ending in any listed token continues, for example Dim s = a & or Foo(. Every
            ' listed ending except "(" and "{" asks for a joining space.
            For Each ending As String In endings
                If line.EndsWith(ending) Then
                    If Not (ending = "(" Or ending = "{") Then
                        continuesWithSpace = True
                    End If
                    Return True
                End If
            Next
            If (nextLine.Length > 0) Then
                ' A next line starting with a listed token also continues the current line, for
                ' example ) or Where x > 1. Every listed start except ")" and "}" asks for a
                ' joining space.
                For Each start As String In starts
                    If nextLine.StartsWith(start) Then
                        If Not (start = ")" Or start = "}") Then
                            continuesWithSpace = True
                        End If
                        Return True
                    End If
                Next
            End If
            Return False
        End If
        Return line.EndsWith(" _")
    End Function

    '''<summary>
    ''' Tests if a line of code contains a comment
    '''</summary>
    '''<param name="line">line of code to test</param>
    Private Shared Function ContainsComment(ByVal line As String) As Boolean
        ' A ' outside quotes means the line has a comment. The 1-based search returns 0 when there
        ' is none.
        If (StringHelper.IndexOfOutsideQuotes(line, "'", 1) > 0) Then
            Return True
        End If
        Return False
    End Function

    '''<summary>
    '''Returns edit point at the end of the statement.
    '''</summary>
    '''<param name="point">An edit point in the line of
    ''' code to start searching</param>
    Friend Shared Function FindStatementEnd(ByVal point As EditPoint) As EditPoint
        Dim withSpace As Boolean
        Dim statementEnd As EditPoint
        Dim lastLine As Integer
        Dim range As SourceRange
        ' For VB, the search walks down from the given line to the first line that does not
        ' continue, and returns a point at that line's end. Non-VB documents delegate to
        ' EditPointHelper.
        If IsVbDocument(point) Then
            statementEnd = point.CreateEditPoint
            statementEnd.MoveToAbsoluteOffset(point.AbsoluteCharOffset)
            lastLine = point.Parent.EndPoint.Line
            Do While (statementEnd.AtEndOfDocument = False)
                Dim lineNum As Integer = statementEnd.Line
                Dim nextLine As String
                Dim line As String = CodeMember2.GetLineText(lineNum, statementEnd)
                nextLine = String.Empty
                If (lineNum < lastLine) Then
                    nextLine = CodeMember2.GetLineText((lineNum + 1), statementEnd)
                End If
                If (IsLineContinued(line, nextLine, statementEnd.DTE.Version, withSpace) = False) Then
                    ' found first line that's not continued
                    statementEnd.EndOfLine()
                    Return statementEnd
                End If
                statementEnd.LineDown(1)
            Loop
            Return statementEnd
        End If
        range = New SourceRange
        range.StartPoint = point
        Return EditPointHelper.ReadCommentText(range)
    End Function

    Private Shared Function IsVbDocument(ByVal point As EditPoint) As Boolean
        Dim codeModel As FileCodeModel
        Try
            ' When the language cannot be found, the document is treated as VB.
            codeModel = DteProjectHelper.GetFileCodeModel(point.Parent.Parent.ProjectItem)
            Return codeModel.Language.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
        Catch
            Return True
        End Try
    End Function

    Private Shared Function IsVbElement(ByVal element As CodeElement) As Boolean
        Try
            ' When the language cannot be read, the element is treated as VB.
            Return element.Language.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB)
        Catch
            Return True
        End Try
    End Function

    '''<summary>
    ''' Returns the code line at the specified line number
    '''</summary>
    '''<param name="line">The target line number</param>
    '''<param name="point">The starting point for searching</param>
    Protected Shared Function GetLineText(ByVal line As Integer, ByVal point As EditPoint) As String
        Dim lineText As String = Nothing
        Try
            lineText = String.Empty
            ' GetLines with line and line + 1 returns exactly one line, since the end line is
            ' excluded. A trailing CR is cut, and a failure gives an empty string.
            lineText = point.GetLines(line, (line + 1))
            If (lineText.EndsWith(vbCr) = True) Then
                lineText = Left(lineText, (Len(lineText) - 1))
            End If
        Catch
        End Try
        Return lineText
    End Function
End Class
