' Represents an interface from the Code Model for documentation output, answering the base class's
' queries with interface-specific data. Most members read the underlying CodeInterface once and
' cache the result in a private field, so later calls return the stored value.
' GetOneLineDeclaration gathers the declaration text with its Inherits lines; GetInherits parses
' that text and keeps only names the Code Model also lists as bases, and IsSubclassOf and
' BaseTypeCodeMembers build on that list. GetWhoImplements scans the repository's cached project
' elements for members that list this interface as implemented.
Imports EnvDTE
Imports EnvDTE80

Friend Class InterfaceElement
  Inherits CodeMember2

  Friend Sub New(ByVal repository As CommentRepository, _
                 ByVal projProfile As Settings.ProjectProfile)
    MyBase.New(repository, projProfile)
  End Sub

  ''' <summary>
  ''' The repository's element list is built on first use and kept for later callers; each element
  ''' whose implemented list contains this FullName becomes a cref reference. A failure returns the
  ''' references found so far.
  ''' </summary>
  Protected Friend Overrides Function GetWhoImplements() As EntryCollection
    Dim who As New EntryCollection
    Try
      With Me.Repository
        If ._cachedRepository Is Nothing Then
          ._cachedRepository = Me.Repository.CollectProjectElements(Me.DteApp)
        End If
        Dim lst As CodeMemberCollection
        lst = ._cachedRepository
        For Each o As CodeMember2 In lst
          If Me.ContainsImplementor(FullName, o.GetImplements) Then
            Dim item As New DocReference(Me.Repository)
            item.CrefName = o.FullName
            who.Add(item)
          End If
        Next
      End With
    Catch
    End Try
    Return who
  End Function

  Friend Function ContainsImplementor(ByVal memberFullName As String, ByVal implementedList As EntryCollection) As Boolean
    ' Returns False for a missing list or when no cref name matches exactly, case included.
    If implementedList Is Nothing Then Exit Function
    For Each item As DocReference In implementedList
      If memberFullName.Equals(item.CrefName) Then Return True
    Next
  End Function

  Protected Friend Overrides Function IsSubclassOf(ByVal superclass As String) As Boolean
    Return Me.InheritsFrom(superclass)
  End Function

  Private Function InheritsFrom(ByVal superclass As String) As Boolean
    Try
      For Each typeRef As TypeReference In Me.GetInherits
        If typeRef.FullName.Equals(superclass) Then Return True
      Next
    Catch
    End Try
    Return False
  End Function

  ''' <summary>
  ''' Returns collection of Class and Interface reads from CodeModel.
  ''' </summary>
  Protected Friend Overridable Function GetInherits() As TypeArgumentList
    Dim inhColl As New TypeArgumentList

    If Me._inherits Is Nothing Then
      Try
        Dim inheritLines() As String
        Dim typeRef As TypeReference
        Dim oneLineDeclaration As String

        ' The declaration may span several lines; it is joined and split on vbCr so each Inherits
        ' clause is examined separately.
        oneLineDeclaration = Me.GetOneLineDeclaration()
        inheritLines = Split(CodeMember2.JoinLines( _
          oneLineDeclaration, vbCr, Me.MemberElement.DTE.Version), vbCr)

        ' Collection of base classes, which returns the inheritance of current element.
        ' Note: all classes are ALWAYS fully qualified.
        Dim bases As CodeElements

        ' The Code Model bases act as a filter: a name parsed from the text is kept only if a
        ' matching base exists.
        bases = Me.DeclaredInterface.Bases

        For Each s As String In inheritLines
          Try
            s = s.TrimStart()
            If s.StartsWith("Inherits ") Then
              ' Interface can inherit from one or more interfaces.
              Dim name As String = s.Substring("Inherits ".Length)
              ' E.g. "Inherits IA, IB" yields two names, each checked on its own; a line that
              ' fails is skipped without stopping the others.
              Dim separated_base_names As String() = TypeReference.SplitTypeList(name)
              For Each base_name As String In separated_base_names
                typeRef = New TypeReference(base_name, Me, Me.Repository)

                If Me.ContainsBase(typeRef, bases) Then
                  inhColl.Add(typeRef)
                End If
              Next
            End If

          Catch
          End Try
        Next
      Catch
      End Try
      ' Cached even when empty or when parsing failed, so the declaration is parsed at most once
      ' per instance.
      Me._inherits = inhColl
      Return inhColl
    End If
    Return Me._inherits
  End Function

  Private Function ContainsBase(ByVal typeRef As TypeReference, _
                    ByVal baseElements As CodeElements) As Boolean

    Dim element As CodeElement
    Dim baseName As String

    Try
      ' Returns False when no base matches or the lookup throws.
      If typeRef.IsGeneric Then
        ' I'm interested only in type name, not how it's decorated.
        For Each element In baseElements
          baseName = TypeReference.ToBacktickArity(element.FullName)
          If typeRef.FullName.Equals(baseName) Then Return True
        Next
      Else
        For Each element In baseElements
          ' I need to compare also namespaces
          If typeRef.FullName.Equals(element.FullName) Then Return True
        Next
      End If
    Catch
    End Try
  End Function

  Private _inherits As TypeArgumentList = Nothing

  Private Function IsInheritanceLine(ByVal lineText As String) As Boolean
    Dim result As Boolean = False
    lineText = StringHelper.TrimLeadingBlanks(lineText)
    ' Blank lines count too, so blank lines between the declaration and its Inherits clauses do
    ' not stop the scan; a keyword followed by a tab also matches.
    If lineText.StartsWith("Inherits ") Or lineText.StartsWith("Inherits" & vbTab) Or _
       lineText.StartsWith("Implements ") Or lineText.StartsWith("Implements" & vbTab) Or _
       lineText.Length = 0 Then
      result = True
    End If
    Return result
  End Function

  Private _oneLineDeclaration As String = Nothing
  ''18.1.2009
  ''' <summary>
  ''' Returns only one line from whole type declaration (sometimes with base interfaces, etc.)
  ''' </summary>
  Protected Friend Overrides Function GetOneLineDeclaration() As String
    'Make attributes and modificators
    Try
      ' An outer failure caches an empty string, while a failure during the continuation scan
      ' keeps the text collected so far.
      If Me._oneLineDeclaration Is Nothing Then
        Dim startPoint As EditPoint = Me.StartPoint
        Dim result As String = _
        CodeMember2.ReadStatementText(startPoint, Me)
        result = TrimTrailingComment(result)
        Try
          ' ReadStatementText moves startPoint forward, so the line it now points at is the next
          ' candidate clause.
          Dim l As Integer = startPoint.Line
          Dim lineText As String = CodeMember2.GetLineText(l, startPoint)
          ' E.g. "Public Interface IFoo" then "Inherits IBar" gives "Public Interface IFoo" & vbCr
          ' & "   Inherits IBar"; the loop stops at the first line that is neither blank nor an
          ' Inherits or Implements clause.
          Do While Me.IsInheritanceLine(lineText)
            lineText = CodeMember2.ReadStatementText(startPoint, Me)
            If StringHelper.TrimLeadingBlanks(lineText).Length <> 0 Then
              ' Indent everything that we include except main declaration line.
              lineText = Me.TrimTrailingComment("   " + lineText)
              result += vbCr + lineText
            End If
            l = startPoint.Line
            lineText = CodeMember2.GetLineText(l, startPoint)
          Loop
        Catch
        End Try
        Me._oneLineDeclaration = result
      End If
    Catch
      Me._oneLineDeclaration = String.Empty
    End Try
    Return Me._oneLineDeclaration
  End Function


  ''' <summary>
  ''' True means not yet checked, Unknown means generic and False means not generic; the first read
  ''' replaces True with one of the other two.
  ''' </summary>
  Private _isGenericState As TriState = TriState.[True]
  Friend Overrides ReadOnly Property IsGeneric() As Boolean
    Get
      If Me._isGenericState = TriState.[True] Then
        ' Init structure.
        If Me.DeclaredInterface2.IsGeneric Then Me._isGenericState = TriState.Unknown Else Me._isGenericState = TriState.[False]
      End If
      Return Me._isGenericState = TriState.Unknown
    End Get
  End Property

  Friend ReadOnly Property DeclaredInterface2() As CodeInterface2
    Get
      Try
        Return DirectCast(Me.MemberElement, CodeInterface2)
      Catch
        Return Nothing
      End Try
    End Get
  End Property

  Public ReadOnly Property FirstBaseInterface() As CodeInterface
    Get
      Try
        If Me._firstBaseInterface Is Nothing Then
          ' Code Model collections are 1-based, so Item(1) is the first declared base; if that
          ' lookup fails the property returns Nothing.
          Me._firstBaseInterface = CType(Me.DeclaredInterface.Bases.Item(1), CodeInterface)
        End If
        Return Me._firstBaseInterface
      Catch
      End Try
    End Get
  End Property

  ''' <summary>
  ''' FullName.
  ''' </summary>
  Friend ReadOnly Property BaseTypeFullName() As String
    Get
      Try
        If Me._baseTypeFullName Is Nothing Then
          ' With no readable first base, reading FullName fails and the cached name falls back to
          ' System.Object.
          Me._baseTypeFullName = Me.FirstBaseInterface.FullName
        End If
      Catch
        Me._baseTypeFullName = "System.Object"
      End Try

      Return Me._baseTypeFullName
    End Get
  End Property

  Friend ReadOnly Property DeclaredInterface() As CodeInterface
    Get
      Try
        Return CType(Me.MemberElement, CodeInterface)
      Catch
        Return Nothing
      End Try
    End Get
  End Property

  Private _baseTypeFullName As String = Nothing
  Private _firstBaseInterface As CodeInterface = Nothing

  Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
    Try
      If Me._typeParams Is Nothing Then
        ' Non-generic interfaces get an empty collection; generic ones parse type parameters from
        ' the declaration text, and a failure also caches an empty collection.
        If Me.IsGeneric = False Then
          Me._typeParams = New TypeParamCollection
        Else
          Me._typeParams = VbParameter.ParseTypeParameters(GetOneLineDeclaration, Me)
        End If
      End If
      Return Me._typeParams
    Catch
      Me._typeParams = New TypeParamCollection
      Return Me._typeParams
    End Try
  End Function
  Private _typeParams As TypeParamCollection = Nothing

  Private _baseTypeMembers As CodeMemberCollection = Nothing
  '20.12.2008
  ''' <summary>
  ''' Collection class contains all methods, properties... from all base (super) types
  ''' not just from the last one.
  ''' </summary>
  Protected Friend Overrides ReadOnly Property BaseTypeCodeMembers() As CodeMemberCollection
    Get
      Dim members As CodeMemberCollection = Nothing
      Try
        If Me._baseTypeMembers Is Nothing Then
          members = New CodeMemberCollection
          For Each typeRef As TypeReference In Me.GetInherits
            Try
              ' Each inherited interface is looked up in the repository's interface table by
              ' metadata name; names not found are skipped.
              members.Add(Me.Repository._interfaces(TypeReference.ToMetadataName(typeRef.FullName, True)))
            Catch
            End Try
          Next
          Me._baseTypeMembers = members
          Return members
        Else
          Return Me._baseTypeMembers
        End If
      Catch
      End Try
      Return members
    End Get
  End Property

  Private _namespace As CodeNamespace = Nothing

  Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
    Get
      Try
        If Me._namespace Is Nothing Then
          Me._namespace = Me.DeclaredInterface.Namespace
        End If
        Return Me._namespace
      Catch
      End Try
    End Get
  End Property

  ''' <summary>
  ''' vsCMAccessAssemblyOrFamily marks the value as not yet read; Accessibility replaces it on first
  ''' use.
  ''' </summary>
  Private _accessibility As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily

  Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
    Get
      If Me._accessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
        ' Init structure.
        Dim access As EnvDTE.vsCMAccess
        access = Me.DeclaredInterface.Access
        ' Default access resolves to Public for a nested interface and to Project otherwise.
        If access = vsCMAccess.vsCMAccessDefault Then
          Me._accessibility = Me.GetDefaultAccessibility
        Else
          Me._accessibility = access
        End If
      End If
      Return Me._accessibility
    End Get
  End Property

  Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
    If Me.IsNested Then
      Return vsCMAccess.vsCMAccessPublic
    Else
      Return vsCMAccess.vsCMAccessProject
    End If
  End Function

  Private _attributes As List(Of AttributeInfo)

  Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
    Get
      Try
        If Me._attributes Is Nothing Then
          ' Read once from the Code Model; a failure returns Nothing and leaves the field unset
          ' for a later retry.
          Me._attributes = AttributeInfo.ReadAttributes(Me.DeclaredInterface.Attributes)
        End If
        Return Me._attributes
      Catch
      End Try
    End Get
  End Property

  Protected Friend Overrides Function GenerateXmlComment() As LineList
    Try
      ' A failure while building the comment returns Nothing.
      Return Me.UserPreferences.interfaceAutoCommentSettings.GetComment(Me)
    Catch
    End Try
  End Function

  Protected Friend Overrides Property DteDocComment() As String
    Get
      ' Reads and writes go straight to the Code Model without caching.
      Return Me.DeclaredInterface.DocComment
    End Get
    Set(ByVal docComment As String)
      Me.DeclaredInterface.DocComment = docComment
    End Set
  End Property

  Protected Friend Overrides Function GetSourceCode() As String
    Dim source As String = String.Empty

    Return source
  End Function

  Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
    ' Basic macros are filled in before the interface body template value is read.
    Me.CompileBasicMacros(template)

    Return template.GetValue("vbdoc-interface-body", False)
  End Function

End Class
