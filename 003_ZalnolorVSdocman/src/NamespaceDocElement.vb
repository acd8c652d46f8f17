' Represents a namespace in the documentation model. It takes no doc comment or attributes from
' the code model, always reports Public access, uses its full name as its display name, and
' contributes no source code or namespace list. HasNoChildren scans the repository's type
' collections so callers can tell whether the namespace holds any documented type.
Imports EnvDTE

Friend Class NamespaceDocElement
    Inherits CodeMember2

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    ''' <summary>
    ''' Reports that no code-model doc comment is available for namespaces, matching the
    ''' DteDocComment below, which returns Nothing and discards assigned values.
    ''' </summary>
    Protected Overrides ReadOnly Property DteDocCommentSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Protected Friend Overrides ReadOnly Property Name() As String
        Get
            ' Namespaces are named by their full name rather than by a last segment.
            Return Me.FullName
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Flag set by callers; this class only stores and returns it.
    ''' </summary>
    Private isPlaceholderFlag As Boolean = False
    Friend Property IsPlaceholder() As Boolean
        Get
            Return Me.isPlaceholderFlag
        End Get
        Set(ByVal value As Boolean)
            Me.isPlaceholderFlag = value
        End Set
    End Property


    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            ' Prefix used for namespaces in XML documentation ID strings.
            Return "N:"
        End Get
    End Property

    Friend ReadOnly Property CodeNamespace() As EnvDTE.CodeNamespace
        Get
            Try
                Return CType(MemberElement, EnvDTE.CodeNamespace)
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            Return Me.CodeNamespace
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            Return GetDefaultAccessibility()
        End Get
    End Property


    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess
        Return EnvDTE.vsCMAccess.vsCMAccessPublic
    End Function

    Private parentCrefLinkText As String = Nothing
    Protected Friend Overrides Property ParentCrefLink() As String
        Get
            If Me.parentCrefLinkText Is Nothing Then Return String.Empty
            Return Me.parentCrefLinkText
        End Get
        Set(ByVal value As String)
            ' Write-once: only the first assigned value is kept and later assignments are ignored;
            ' until a value is set, the getter returns String.Empty.
            If Me.parentCrefLinkText Is Nothing Then Me.parentCrefLinkText = value
        End Set
    End Property

#Region "Document creation methods"
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        CompileBasicMacros(template)

        ' The template's MEMBER-NAME macro receives the namespace's full name before the namespace
        ' body is expanded.
        template.SetValue("MEMBER-NAME", Me.FullName)

        Return template.GetValue("vbdoc-namespace-body", False)
    End Function

    Protected Friend Overrides Function GetSourceCode() As String
        Return String.Empty
    End Function

    Protected Friend Overrides Function GetNamespaceList() As EntryCollection
        Return New EntryCollection()
    End Function

    ''' <summary>
    ''' Checks if there are any types contained in this namespace.
    ''' </summary>
    ''' <returns>True if no types are contained, false otherwise.</returns>
    Friend Function HasNoChildren() As Boolean
        ' A child is any module, interface, structure, enumeration or delegate whose
        ' ParentFullName equals this namespace's full name exactly, compared case-sensitively.
        ' Members that throw during the check are skipped. If the scan itself fails, False is
        ' returned, so the namespace is treated as having children.
        Try
            For Each member As CodeMember2 In Me.Repository._modules
                Try
                    If member.ParentFullName.Equals(Me.FullName) Then Return False
                Catch
                End Try
            Next
            For Each member As CodeMember2 In Me.Repository._interfaces
                Try
                    If member.ParentFullName.Equals(Me.FullName) Then Return False
                Catch
                End Try
            Next
            For Each member As CodeMember2 In Me.Repository._structures
                Try
                    If member.ParentFullName.Equals(Me.FullName) Then Return False
                Catch
                End Try
            Next
            For Each member As CodeMember2 In Me.Repository._enumerations
                Try
                    If member.ParentFullName.Equals(Me.FullName) Then Return False
                Catch
                End Try
            Next
            For Each member As CodeMember2 In Me.Repository._delegates
                Try
                    If member.ParentFullName.Equals(Me.FullName) Then Return False
                Catch
                End Try
            Next
            Return True
        Catch
            Return False
        End Try
    End Function
#End Region

End Class
