' Represents an enumeration in the documentation model. It reads the enum's doc comment,
' attributes, namespace and accessibility from the wrapped EnvDTE code element and caches each one
' on first use. The list of member names is filled during ComputeProperties, so field elements can
' later walk it in declaration order to work out implicit values. Compile labels each constant
' reference from the repository with that constant's summary, then passes the list to the template
' before expanding the enumeration body.
Option Explicit On

Imports EnvDTE

Friend Class EnumDocElement
    Inherits CodeMember2

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return Me.CodeEnum.DocComment
        End Get
        Set(ByVal Value As String)
            Me.CodeEnum.DocComment = Value
        End Set
    End Property


    ''' <summary>
    ''' Lazily built list of the full names of the enum's variable members, in the order the code
    ''' model lists them; other member kinds are skipped.
    ''' </summary>
    Private fieldNameList As ArrayList = Nothing

    Friend ReadOnly Property FieldNames() As ArrayList
        Get
            If fieldNameList Is Nothing Then
                fieldNameList = New ArrayList
                For Each codeElement As CodeElement In Me.CodeEnum.Members
                    If (codeElement.Kind <> EnvDTE.vsCMElement.vsCMElementVariable) Then Continue For
                    Me.fieldNameList.Add(codeElement.FullName)
                Next
            End If
            Return Me.fieldNameList
        End Get
    End Property

    Private attributeList As List(Of AttributeInfo)
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                ' Cached after the first successful read; if reading throws, Nothing is returned
                ' and the next call tries again.
                If attributeList Is Nothing Then
                    attributeList = AttributeInfo.ReadAttributes(Me.CodeEnum.Attributes)
                End If
                Return attributeList
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Friend ReadOnly Property CodeEnum() As EnvDTE.CodeEnum
        Get
            Try
                ' Yields Nothing instead of throwing when the wrapped element is not a CodeEnum.
                Return CType(Me.MemberElement, EnvDTE.CodeEnum)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Private cachedNamespace As EnvDTE.CodeNamespace = Nothing
    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            ' When the lookup throws, the getter falls through without a Return and so yields
            ' Nothing, the default for a reference type.
            Try
                If Me.cachedNamespace Is Nothing Then
                    Me.cachedNamespace = Me.CodeEnum.Namespace
                End If
                Return Me.cachedNamespace
            Catch
            End Try
        End Get
    End Property

    ''' <summary>
    ''' vsCMAccessAssemblyOrFamily serves as the not-yet-computed marker, so an enum whose real
    ''' access is that kind is looked up again on every call.
    ''' </summary>
    Private cachedAccessibility As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            If Me.cachedAccessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As vsCMAccess = Me.CodeEnum.Access
                ' A default (unstated) access is replaced by GetDefaultAccessibility: Public for a
                ' nested enum, Project (Friend) otherwise.
                If access <> Global.EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    Me.cachedAccessibility = access
                Else
                    Me.cachedAccessibility = GetDefaultAccessibility()
                End If
            End If
            Return Me.cachedAccessibility
        End Get
    End Property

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

    Protected Friend Overrides Sub ComputeProperties()
        MyBase.ComputeProperties()
        ' Reading FieldNames here forces the member list to be built while properties are
        ' computed, before any field asks for it.
        Dim names As ArrayList = Me.FieldNames
    End Sub


    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        Me.CompileBasicMacros(template)

        Try
            Dim list As EntryCollection = Me.Repository.GetConstantMembers(Me)
            For Each itmx As DocReference In list
                Try
                    Dim itm As CodeMember2 = itmx.Target
                    Dim summary As String = itm.ReadSummary(Nothing)
                    ' An empty summary becomes a single space so the label is never empty; a
                    ' failure for one constant leaves its label unchanged and the loop moves on.
                    If summary.Length = 0 Then summary = " "
                    itmx.Label = summary
                Catch
                End Try
            Next
            template.SetObjectValue("CONSTANTS-LINK-LIST", list)
        Catch
        End Try

        Return template.GetValue("vbdoc-enumeration-body", False)
    End Function

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            ' Uses the structure auto-comment settings rather than separate enum settings; any
            ' failure returns Nothing.
            Return UserPreferences.structureAutoCommentSettings.GetComment(Me)
        Catch

        End Try
        Return Nothing
    End Function
End Class
