' Wraps a Visual Studio code-model class or module for the documentation generator, answering
' questions about its generics, base type, interfaces, modifiers, attributes and accessibility.
' Answers come either from the EnvDTE CodeClass/CodeClass2 view of MemberElement or from the
' declaration text that GetOneLineDeclaration reads once from the editor. ImplementedInterfaces,
' BaseFullName, IsNotInheritable and GetTypeParamCollection then parse that cached text. Most
' properties cache their first result in a private field and swallow exceptions, falling back to
' Nothing, an empty value or System.Object. Base-type data flows from BaseClass to BaseFullName,
' then to SuperClassCrefId and BaseTypeCodeMembers, which look the base up in the repository.
Option Explicit On
Option Strict On

Imports System
Imports System.Text.StringBuilder

Imports EnvDTE
Imports EnvDTE80
Imports vsCMElement = EnvDTE.vsCMElement
Imports VSLangProj
Imports Microsoft.VisualStudio.Shell.Interop

Friend Class ClassElement

  Inherits CodeMember2

  Friend Sub New(ByVal commentRepo As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
    MyBase.New(commentRepo, projProfile)
  End Sub

  '-------------------------------------------------------------------------------
  'DTE CodeElement IMPLEMENTATION
  '-------------------------------------------------------------------------------
#Region "DTE CodeElement IMPLEMENTATION"

#Region "DteDocComment"

  Protected Friend Overrides Property DteDocComment() As String
    Get
      Return CodeClass.DocComment
    End Get
    Set(ByVal value As String)
      CodeClass.DocComment = value
    End Set
  End Property

#End Region

#End Region
  '-------------------------------------------------------------------------------
  'CROSS CodeElement IMPLEMENTATION
  '-------------------------------------------------------------------------------
#Region "CROSS CodeElement IMPLEMENTATION"

  ''' <summary>
  ''' Three-state cache with its own meaning: TriState.True marks "not yet read", Unknown stands for
  ''' generic and False for non-generic, so CodeClass2.IsGeneric is read only once.
  ''' </summary>
  Private clsIsGeneric As TriState = TriState.True

  Friend Overrides ReadOnly Property IsGeneric() As Boolean
    Get
      If clsIsGeneric = TriState.True Then
        If CodeClass2.IsGeneric Then
          clsIsGeneric = TriState.Unknown
        Else
          clsIsGeneric = TriState.False
        End If
      End If
      Return clsIsGeneric = TriState.Unknown
    End Get
  End Property

  '-------------------------------------------------------------------------------
  'DTE CodeClass2 IMPLEMENTATION
  '-------------------------------------------------------------------------------
#Region "DTE CodeClass2 IMPLEMENTATION"

  ''' <summary>
  ''' Returns Nothing instead of throwing when MemberElement cannot be cast to CodeClass2.
  ''' </summary>
  Friend ReadOnly Property CodeClass2() As EnvDTE80.CodeClass2
    Get
      Try
        Return DirectCast(MemberElement, EnvDTE80.CodeClass2)
      Catch
        Return Nothing
      End Try
    End Get
  End Property

#End Region
  '-------------------------------------------------------------------------------
  'DTE CodeClass IMPLEMENTATION
  '-------------------------------------------------------------------------------
#Region "DTE CodeClass IMPLEMENTATION"

#Region "ImplementedInterfaces"

  Private clsImplInterfaces As TypeArgumentList

  ''' <summary>
  ''' Parses the Implements lines of the cached declaration, splits each into type names, and keeps
  ''' only names that match an interface the code model reports. For example, "Implements IFoo,
  ''' IBar" yields two TypeReferences, each checked against CodeClass.ImplementedInterfaces. A
  ''' failure on one line skips that line; a failure of the whole build caches an empty list.
  ''' </summary>
  Protected Friend Overridable ReadOnly Property ImplementedInterfaces() As TypeArgumentList
    Get
      Try
        If clsImplInterfaces Is Nothing Then
          Dim TempImplInterfaces As New TypeArgumentList
          ' The declaration is joined with vbCr and split back into lines so each Inherits or
          ' Implements clause can be tested on its own.
          Dim Lines() As String = Split(JoinLines(GetOneLineDeclaration(), _
            vbCr, MemberElement.DTE.Version), vbCr)
          Dim codeElems As CodeElements = CodeClass.ImplementedInterfaces

          For Each Str As String In Lines
            Try
              Str = Str.TrimStart()
              If Str.StartsWith("Implements ") Then
                Dim intifc As String = Str.Substring("Implements ".Length)
                Dim strings() As String = TypeReference.SplitTypeList(intifc)
                For Each Str2 As String In strings
                  Dim typeRef As New TypeReference(Str2, Me, Repository)

                  If Me.IsImplementedInterfaceFullNameOK(typeRef, codeElems) Then
                    TempImplInterfaces.Add(typeRef)
                  End If
                Next
              End If
            Catch
            End Try
          Next

          clsImplInterfaces = TempImplInterfaces
        End If

        Return clsImplInterfaces
      Catch
        clsImplInterfaces = New TypeArgumentList
        Return clsImplInterfaces
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Generic references are compared with the code-model name after TypeReference.ToBacktickArity,
  ''' non-generic ones with the name as given; any exception counts as no match.
  ''' </summary>
  Private Function IsImplementedInterfaceFullNameOK(ByVal InterfLine As TypeReference, _
    ByVal codeElems As CodeElements) As Boolean
    Try
      If InterfLine.IsGeneric Then
        For Each ce As CodeElement In codeElems
          If InterfLine.FullName.Equals(TypeReference.ToBacktickArity(ce.FullName)) Then
            Return True
          End If
        Next
      Else
        For Each ce As CodeElement In codeElems
          If InterfLine.FullName.Equals(ce.FullName) Then
            Return True
          End If
        Next
      End If
    Catch
    End Try
    Return False
  End Function

#End Region
#Region "IsAbstract"

  Private clsIsAbstract As TriState = TriState.True

  Friend ReadOnly Property IsAbstract() As Boolean
    Get
      Try
        If clsIsAbstract = TriState.True Then
          ' CInt(True) is -1, the same value as TriState.True, so for an abstract class the field
          ' stays at the "not read" marker and CodeClass.IsAbstract is queried on every access. A
          ' non-abstract class stores 0 (TriState.False) and is read once.
          clsIsAbstract = CType(CInt(CodeClass.IsAbstract), TriState)
        End If
        Return CInt(clsIsAbstract) <> 0
      Catch
        Return False
      End Try
    End Get
  End Property

#End Region
#Region "IsNotInheritable"

  Private clsIsFinal As TriState = TriState.True

  Protected Friend Overridable ReadOnly Property IsNotInheritable() As Boolean
    Get
      Try
        If clsIsFinal = TriState.True Then
          ' Decided by a text search of the declaration for "NotInheritable" followed by a space;
          ' the same -1/0 conversion as IsAbstract means only a False result stays cached.
          clsIsFinal = CType(CInt(GetOneLineDeclaration().IndexOf("NotInheritable ") >= 0), TriState)
        End If
        Return CInt(clsIsFinal) <> 0
      Catch
        Return False
      End Try
    End Get
  End Property

#End Region
#Region "Attributes"

  Private myAttributeItems As List(Of AttributeInfo)

  Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
    Get
      Try
        If myAttributeItems Is Nothing Then
          ' On failure Nothing is returned and nothing is cached, so the next call tries again.
          myAttributeItems = AttributeInfo.ReadAttributes(CodeClass.Attributes)
        End If
        Return myAttributeItems
      Catch
        Return Nothing
      End Try
    End Get
  End Property

#End Region

#Region "Friend Functions And Properties"

#Region "CodeClass"

  Friend ReadOnly Property BaseClass() As EnvDTE.CodeClass
    Get
      Try
        If ccBaseClass Is Nothing Then
          ' Code-model collections are indexed from 1, so Item(1) is the first listed base. A
          ' failure returns Nothing without caching, so the lookup is retried next time.
          ccBaseClass = DirectCast(CodeClass.Bases.Item(1), EnvDTE.CodeClass)
        End If
        Return ccBaseClass
      Catch
      End Try
      Return Nothing
    End Get
  End Property
  Private ccBaseClass As EnvDTE.CodeClass = Nothing

#End Region

#End Region

#Region "Protected Internal Functions And Properties"

#Region "BaseType"

  Protected Friend Overridable ReadOnly Property BaseType() As TypeReference
    Get
      If myBaseType Is Nothing Then
        myBaseType = New TypeReference(BaseFullName, Me, Repository)
      End If
      Return myBaseType
    End Get
  End Property
  Private myBaseType As TypeReference = Nothing

#End Region
#Region "BaseFullName"

  ''' <summary>
  ''' Starts from the code-model full name of the base. When it contains "(", the base is generic
  ''' and the name is rebuilt from the Inherits line, keeping the type arguments as written and
  ''' prefixing the namespace part of the code-model name. For example, "A.B.Base(Of T)" gives
  ''' prefix "A.B"; the line "Inherits Base(Of String)" then yields "A.B.Base(Of String)". Any
  ''' exception, including a missing BaseClass, yields and caches "System.Object".
  ''' </summary>
  Protected Friend Overridable ReadOnly Property BaseFullName() As String
    Get
      Try
        If mySuperClass Is Nothing Then
          mySuperClass = BaseClass.FullName
          Dim idx As Integer = mySuperClass.IndexOf("("c)

          If idx >= 0 Then
            'There is a Generic base.
            Dim lines() As String = Split(JoinLines(GetOneLineDeclaration(), _
              vbCr, MemberElement.DTE.Version), vbCr)

            For Each Str As String In lines
              Try

                Str = Str.TrimStart()
                If Str.StartsWith("Inherits ") Then
                  Dim Prefix As String = String.Empty
                  ' LastIndexOf searches backward from the "(" position, so only a dot in the
                  ' qualifier counts, not dots inside the type arguments.
                  idx = mySuperClass.LastIndexOf("."c, idx)

                  If idx >= 0 Then
                    Prefix = mySuperClass.Substring(0, idx)
                  End If

                  mySuperClass = Str.Substring("Inherits ".Length).Trim

                  idx = mySuperClass.IndexOf("("c)
                  ' Any qualifier written in the Inherits clause is stripped so it is not doubled
                  ' with the prefix.
                  If idx >= 0 Then idx = mySuperClass.LastIndexOf("."c, idx) Else idx = mySuperClass.LastIndexOf("."c)

                  If idx >= 0 Then
                    mySuperClass = mySuperClass.Substring(idx + 1)
                  End If

                  If Prefix.Length > 0 Then
                    mySuperClass = Prefix & "." & mySuperClass
                  End If

                  Exit For
                End If
              Catch
              End Try
            Next

            If mySuperClass Is Nothing Then
              'This seems to be a Generic class, the base is not defined.
              mySuperClass = "System.Object"
            End If
          End If
        End If
      Catch
        mySuperClass = "System.Object"
      End Try

      Return mySuperClass
    End Get
  End Property

  Private mySuperClass As String = Nothing


#End Region
#Region "BaseTypeCodeMembers"

  Protected Friend Overrides ReadOnly Property BaseTypeCodeMembers() As CodeMemberCollection
    Get
      Dim baseMembers As CodeMemberCollection = Nothing
      Try
        If myBaseTypeCodeMembers Is Nothing Then
          baseMembers = New CodeMemberCollection
          ' Holds a single entry: the repository module stored under the metadata name of
          ' BaseFullName. If the lookup throws, Nothing is returned and nothing is cached.
          baseMembers.Add(Repository._modules(TypeReference.ToMetadataName(BaseFullName, True)))
          myBaseTypeCodeMembers = baseMembers
        Else
          baseMembers = myBaseTypeCodeMembers
        End If
      Catch
      End Try
      Return baseMembers
    End Get
  End Property

  Private myBaseTypeCodeMembers As CodeMemberCollection = Nothing

#End Region
#Region "SuperClassCrefId"

  Protected Friend Overrides ReadOnly Property SuperClassCrefId() As String
    Get
      Try
        If mySuperClassCrefId Is Nothing Then
          ' Same metadata name used as the key in BaseTypeCodeMembers; an exception caches an
          ' empty string instead.
          mySuperClassCrefId = TypeReference.ToMetadataName(BaseFullName, True)
        End If
      Catch
        mySuperClassCrefId = String.Empty
      End Try

      Return mySuperClassCrefId
    End Get
  End Property

  Private mySuperClassCrefId As String = Nothing

#End Region

#End Region

#Region "Friend Functions And Properties"

#Region "CodeClass"

  Friend ReadOnly Property CodeClass() As EnvDTE.CodeClass
    Get
      Try
        Return DirectCast(MemberElement, EnvDTE.CodeClass)
      Catch
        Return Nothing
      End Try
    End Get
  End Property

#End Region

#End Region

  Private ccNamespace As CodeNamespace = Nothing
  Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
    Get
      Try
        If ccNamespace Is Nothing Then

          ccNamespace = CodeClass.Namespace
        End If
      Catch
      End Try
      Return ccNamespace
    End Get
  End Property

  Private myAccess As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
  Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess

    Get
      ' vsCMAccessAssemblyOrFamily serves as the "not yet read" marker. A declared access of
      ' Default is replaced by GetDefaultAccessibility, so Default is never returned.
      If myAccess = vsCMAccess.vsCMAccessAssemblyOrFamily Then
        Dim classAccess As vsCMAccess = CodeClass.Access
        If classAccess = vsCMAccess.vsCMAccessDefault Then
          myAccess = GetDefaultAccessibility()
        Else
          myAccess = classAccess
        End If
      End If
      Return myAccess
    End Get
  End Property

#End Region

#End Region

#Region "GetTypeParamCollection"

  Private myTypeParams As TypeParamCollection = Nothing

  ''' <summary>
  ''' Non-generic classes get an empty collection without touching the declaration text. Generic
  ''' ones have their type parameters parsed from the cached declaration. A failure caches an empty
  ''' collection.
  ''' </summary>
  Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
    Try
      If myTypeParams Is Nothing Then
        If Not IsGeneric Then
          myTypeParams = New TypeParamCollection
        Else
          myTypeParams = VbParameter.ParseTypeParameters(GetOneLineDeclaration(), Me)
        End If
      End If
      Return myTypeParams
    Catch
      myTypeParams = New TypeParamCollection
      Return myTypeParams
    End Try
  End Function

#End Region

  ''' <summary>
  ''' Only classes are handled; other kinds return Nothing. The repository's base entry is
  ''' preferred, and a new ClassElement wrapping the code-model base is built when that entry is
  ''' missing. When the code model reports a base, the result becomes Nothing if reading its
  ''' ContainingItem throws. Any other exception also returns Nothing.
  ''' </summary>
  Friend Function GetBaseTypeDeclaration() As ClassElement

    Try
      If MyBase.ElementKind = vsCMElement.vsCMElementClass Then

        GetBaseTypeDeclaration = DirectCast(BaseTypeCodeMembers(1), ClassElement)

        Dim ClsOfBase As EnvDTE.CodeClass = BaseClass
        If Not ClsOfBase Is Nothing Then

          If GetBaseTypeDeclaration Is Nothing Then
            'There is not an instance of the base ClassElement.

            GetBaseTypeDeclaration = New ClassElement(Repository, ProjectSettings)
            GetBaseTypeDeclaration.MemberElement = DirectCast(ClsOfBase, CodeElement)
            GetBaseTypeDeclaration.ParentElement = DirectCast(ClsOfBase, CodeElement)
          End If

          Try
            ' The value read here is unused; only whether the read throws matters.
            Dim pi As ProjectItem = GetBaseTypeDeclaration.ContainingItem
          Catch
            GetBaseTypeDeclaration = Nothing
          End Try
        End If
      End If
    Catch
      GetBaseTypeDeclaration = Nothing
    End Try

  End Function

#Region "IsSubclassOf"

  ''' <summary>
  ''' Always False for kinds other than a class, such as modules.
  ''' </summary>
  Protected Friend Overrides Function IsSubclassOf(ByVal superclass As String) As Boolean
    Dim RetVal As Boolean = False

    If MyBase.ElementKind = EnvDTE.vsCMElement.vsCMElementClass Then

      RetVal = RecIsSubclassOf(superclass)
    End If
    Return RetVal
  End Function

  ''' <summary>
  ''' Compares class_name exactly, case-sensitive, with the label of each base-class entry the
  ''' repository returns. The loop does not stop at a match, and an exception ends the scan while
  ''' keeping any match already found.
  ''' </summary>
  Private Function RecIsSubclassOf(ByVal class_name As String) As Boolean
    Dim RetVal As Boolean = False

    Try
      For Each Entry As DocReference In Repository.GetBaseClassMembers(Me)

        If Entry.Label.Equals(class_name) Then
          RetVal = True
        End If

      Next
    Catch
    End Try

    Return RetVal
  End Function

#End Region

  ''' <summary>
  ''' Nested types default to Public, top-level ones to Project (Friend) access.
  ''' </summary>
  Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
    If IsNested() Then
      Return vsCMAccess.vsCMAccessPublic
    Else
      Return vsCMAccess.vsCMAccessProject
    End If
  End Function

#Region "GetSourceCode()"

  Protected Friend Overrides Function GetSourceCode() As String
    GetSourceCode = String.Empty
  End Function

#End Region

#Region "GetOneLineDeclaration()"

  'Optimization: declarations are quite costly, get them only once and store.
  Private myDecl As String = Nothing

  ''' <summary>
  ''' Reads the statement at StartPoint and drops its trailing comment. It then appends following
  ''' lines while they are Inherits, Implements, preprocessor or blank, joining them with vbCr and
  ''' indenting each with three spaces; blank lines are read but not appended. The result is cached.
  ''' A failure while appending keeps the lines gathered so far, and a failure on the first
  ''' statement caches an empty string.
  ''' </summary>
  Protected Friend Overrides Function GetOneLineDeclaration() As String

    Try
      If myDecl Is Nothing Then

        Dim strt As EditPoint = StartPoint
        Dim Line As String = ReadStatementText(strt, Me)

        Line = TrimTrailingComment(Line)

        Try
          Dim l As Integer = strt.Line
          Dim Str As String = GetLineText(l, strt)

          While LineShouldBeAddedToDeclar(Str)

            Str = ReadStatementText(strt, Me)

            If StringHelper.TrimLeadingBlanks(Str).Length <> 0 Then

              Str = TrimTrailingComment("   " & Str)

              Line &= vbCr & Str
            End If

            l = strt.Line
            Str = GetLineText(l, strt)
          End While

        Catch
        End Try

        myDecl = Line
      End If
    Catch
      myDecl = String.Empty
    End Try

    Return myDecl
  End Function

  ''' <summary>
  ''' Matching is case-insensitive through ToLower. The keywords must be followed by a space or tab,
  ''' so an identifier that merely starts with them does not match. Lines starting with "#" and
  ''' empty lines also continue the declaration.
  ''' </summary>
  Private Function LineShouldBeAddedToDeclar(ByVal Str As String) As Boolean
    Dim RetVal As Boolean = False

    Str = StringHelper.TrimLeadingBlanks(Str).ToLower

    If Str.StartsWith("inherits ") Or Str.StartsWith("inherits" & vbTab) Or _
      Str.StartsWith("implements ") Or Str.StartsWith("implements" & vbTab) Or _
      Str.StartsWith("#") Or Str.Length = 0 Then
      RetVal = True
    End If

    Return RetVal
  End Function

#End Region

  Private Function InterfacesAsBases() As EntryCollection
    Dim cmc As New EntryCollection

    For Each interf As TypeReference In ImplementedInterfaces
      Dim c As New DocReference(Repository)
      c.Label = interf.ShortName
      ' "T:" is the XML documentation ID prefix for types.
      c.CrefName = "T:" & interf.FullName
      cmc.Add(c)
    Next

    Return cmc
  End Function

  Friend Overrides Function GetThreadSafety(ByVal interf As IProjectDocumentation) As GenerationOptions

    Return interf.GetThreadSafety()

  End Function

#Region "GenerateXmlComment [classes]"

  ''' <summary>
  ''' Built from the user's class auto-comment settings; returns Nothing if that throws.
  ''' </summary>
  Protected Friend Overrides Function GenerateXmlComment() As LineList
    Try
      Return UserPreferences.classAutoCommentSettings.GetComment(Me)
    Catch
    End Try
    Return Nothing
  End Function

#End Region

  ''' <summary>
  ''' Macros are filled in first; modules then use the standard-module body template and every other
  ''' kind uses the object body template.
  ''' </summary>
  Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String

    CompileBasicMacros(template)

    Select Case MyBase.ElementKind
      Case vsCMElement.vsCMElementModule
        Return template.GetValue("vbdoc-stdmodule-body", False)
      Case Else
        Return template.GetValue("vbdoc-object-body", False)
    End Select

  End Function

End Class
