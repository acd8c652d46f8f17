' Represents a structure in the documentation model, wrapping EnvDTE CodeStruct and CodeStruct2
' and caching what it reads. GetOneLineDeclaration gathers the Structure statement and the
' Inherits and Implements lines that follow it into one vbCr-separated text. ImplementedInterfaces
' and GetTypeParamCollection both parse that text, and ImplementedInterfaces also checks each
' named interface against the code model's own list. Accessibility, namespace, attributes and the
' generic flag are read lazily, and Compile expands the structure body template.
Imports EnvDTE

Friend Class StructureDocElement
	Inherits CodeMember2

	Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
		MyBase.New(repository, projProfile)
	End Sub

	Protected Friend Overrides Property DteDocComment() As String
		Get
			Return Me.CodeStruct.DocComment
		End Get
		Set(ByVal Value As String)
			Me.CodeStruct.DocComment = Value
		End Set
	End Property

    ''' <summary>
    ''' TriState.True marks "not yet read". After the first read, False means not generic and
    ''' Unknown stands for generic, so both answers are cached.
    ''' </summary>
    Private isGenericState As TriState = TriState.[True]
    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            If Me.isGenericState = TriState.[True] Then
                If Not Me.CodeStruct2.IsGeneric Then
                    Me.isGenericState = TriState.[False]
                Else
                    Me.isGenericState = TriState.Unknown
                End If
            End If
            Return (Me.isGenericState = TriState.Unknown)
        End Get
	End Property

	Friend ReadOnly Property CodeStruct2() As EnvDTE80.CodeStruct2
		Get
			Try
                Return CType(MemberElement, EnvDTE80.CodeStruct2)
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Private implementedList As TypeArgumentList = Nothing
    Protected Friend Overridable ReadOnly Property ImplementedInterfaces() As TypeArgumentList
        Get
            Try
				If Me.implementedList Is Nothing Then
					Dim interfaces As New TypeArgumentList()

                    ' The declaration text is joined through JoinLines, using the DTE version, and
                    ' split on vbCr into the header line and its following clause lines.
                    Dim list As String() = Split(CodeMember2.JoinLines(Me.GetOneLineDeclaration(), vbCr, Me.MemberElement.DTE.Version), vbCr, , CompareMethod.Binary)
                    Dim codeInterfaces As EnvDTE.CodeElements = Me.CodeStruct.ImplementedInterfaces
                    For Each line As String In list
                        Try
                            line = line.TrimStart()
                            ' Only lines beginning with "Implements " are used; their type list is
                            ' split by SplitTypeList, and each name is kept only when the code
                            ' model also reports an interface with a matching full name.
                            If line.StartsWith("Implements ") Then
                                Dim interfaceString As String = line.Substring("Implements ".Length)
                                Dim interfaceItems As String() = TypeReference.SplitTypeList(interfaceString)
                                For Each interfaceItem As String In interfaceItems
                                    Dim interfaceRef As New TypeReference(interfaceItem, Me, Me.Repository)
                                    If Me.IsImplemented(interfaceRef, codeInterfaces) Then
                                        interfaces.Add(interfaceRef)
                                    End If
                                Next
                            End If
                        Catch
                        End Try
                    Next
                    Me.implementedList = interfaces
                End If
                Return Me.implementedList
            Catch
                ' Any failure outside the per-line handling caches an empty list, so later calls
                ' return it without retrying.
                Me.implementedList = New TypeArgumentList
                Return Me.implementedList
            End Try
        End Get
    End Property

    Private Function IsImplemented(ByVal typeRef As TypeReference, ByVal elements As EnvDTE.CodeElements) As Boolean
        Try
            ' Generic references are compared against the code-model name after ToBacktickArity
            ' conversion, and non-generic ones against the name as it stands; any exception counts
            ' as not implemented.
            If typeRef.IsGeneric Then
                For Each element As CodeElement In elements
                    If typeRef.FullName.Equals(TypeReference.ToBacktickArity(element.FullName)) Then Return True
                Next
            Else
                For Each element As CodeElement In elements
                    If typeRef.FullName.Equals(element.FullName) Then Return True
                Next
            End If
        Catch
        End Try


        Return False
    End Function
    Private attributeList As List(Of AttributeInfo)
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                If attributeList Is Nothing Then
                    attributeList = AttributeInfo.ReadAttributes(Me.CodeStruct.Attributes)
                End If
                Return attributeList
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property CodeStruct() As EnvDTE.CodeStruct
        Get
            Try
                Return CType(Me.MemberElement, EnvDTE.CodeStruct)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private cachedNamespace As CodeNamespace = Nothing
    Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
        Get
            Try
                If Me.cachedNamespace Is Nothing Then
                    Me.cachedNamespace = Me.CodeStruct.Namespace
                End If
                Return Me.cachedNamespace
            Catch
            End Try
        End Get
    End Property

    Private cachedAccessibility As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            ' vsCMAccessAssemblyOrFamily marks an uncomputed value; a default access becomes
            ' Public when nested and Project (Friend) otherwise, through GetDefaultAccessibility.
            If Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As vsCMAccess = Me.CodeStruct.Access
                If access = Global.EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    Me.cachedAccessibility = GetDefaultAccessibility()
                Else
                    Me.cachedAccessibility = access
                End If
            End If
            Return Me.cachedAccessibility
        End Get
    End Property

    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            ' Type parameters are parsed from the one-line declaration only for generic
            ' structures; a non-generic structure, or any parse failure, caches an empty
            ' collection.
            If Me.typeParams Is Nothing Then
                If Me.IsGeneric Then
                    Me.typeParams = VbParameter.ParseTypeParameters(Me.GetOneLineDeclaration, Me)
                Else
                    Me.typeParams = New TypeParamCollection
                End If
            End If
            Return Me.typeParams
        Catch
            Me.typeParams = New TypeParamCollection
            Return Me.typeParams
        End Try
    End Function

    Private typeParams As TypeParamCollection = Nothing

	''' <summary>
	''' Provides default value for Accessibility property.
	''' </summary>
	Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
		If IsNested() Then
			Return EnvDTE.vsCMAccess.vsCMAccessPublic
		Else
			Return EnvDTE.vsCMAccess.vsCMAccessProject
		End If
	End Function

	Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)
		Return template.GetValue("vbdoc-structure-body", False)
    End Function

    Private declarationText As String = Nothing
    Protected Friend Overrides Function GetOneLineDeclaration() As String
        Try
            If Me.declarationText Is Nothing Then
                Dim ep As EditPoint = Me.StartPoint
                Dim oneLineDeclaration As String = CodeMember2.ReadStatementText(ep, Me)
                oneLineDeclaration = Me.TrimTrailingComment(oneLineDeclaration)
                Try
                    Dim lineNumber As Integer = ep.Line
                    Dim lineText As String = CodeMember2.GetLineText(lineNumber, ep)

                    ' Following lines that are blank or start with Inherits or Implements are
                    ' folded in. Each non-blank statement is appended after a vbCr with a
                    ' three-space indent and its comment removed, and the loop stops at the first
                    ' other line. If this part throws, the text gathered so far is kept.
                    Do While (Me.IsInheritsOrImplementsLine(lineText))
                        lineText = CodeMember2.ReadStatementText(ep, Me)
                        If (StringHelper.TrimLeadingBlanks(lineText).Length <> 0) Then
                            lineText = Me.TrimTrailingComment("   " & lineText)
                            oneLineDeclaration = oneLineDeclaration + vbCr + lineText
                        End If
                        lineNumber = ep.Line
                        lineText = CodeMember2.GetLineText(lineNumber, ep)
                    Loop
                Catch
                End Try


                Me.declarationText = oneLineDeclaration
            End If
        Catch
            ' A failure outside the clause loop caches an empty declaration.
            Me.declarationText = String.Empty
        End Try
        
        Return Me.declarationText
    End Function

    Private Function IsInheritsOrImplementsLine(ByVal text As String) As Boolean
        Dim isMatch As Boolean = False
        text = StringHelper.TrimLeadingBlanks(text)
        ' The keyword must be followed by a space or tab, so a name such as "InheritsFrom" does
        ' not match; blank lines also match, which lets the loop in GetOneLineDeclaration pass
        ' over them.
        If text.StartsWith("Inherits ") Or text.StartsWith("Inherits" & vbTab) Or text.StartsWith("Implements ") Or text.StartsWith("Implements" & vbTab) Or text.Length = 0 Then isMatch = True
        Return isMatch
    End Function
    Friend Overrides Function GetThreadSafety(ByVal project As IProjectDocumentation) As GenerationOptions
        ' Thread safety for structures is taken from the project's setting.
        Return project.GetThreadSafety()
    End Function

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            ' Shares the structure auto-comment settings with enumerations; any failure returns
            ' Nothing.
            Return UserPreferences.structureAutoCommentSettings.GetComment(Me)
        Catch

        End Try
        Return Nothing
    End Function
End Class
