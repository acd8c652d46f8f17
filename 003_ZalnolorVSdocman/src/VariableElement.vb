' Wraps a Visual Studio code-model variable so the documentation generator can read its traits,
' source span and comments, and can link dependency-property fields to their properties. Most
' properties read the EnvDTE CodeVariable kept in MemberElement and cache the answer in a private
' field whose starting value means "not computed yet". Exceptions from the code model are caught
' and turned into a neutral default. Facts the code model does not expose, such as ReadOnly,
' WithEvents and type parameters, come from scanning the GetOneLineDeclaration text.
' TryResolveDependencyProperty must run, directly or through IsPropertyCandidate, before
' SetAccessor, GetAccessor or HasAccessors can report anything but Nothing or false.
Imports Zalnolor.VSdocman.Settings
Imports EnvDTE
Imports EnvDTE80

Friend Class VariableElement
    Inherits CodeMember2

#Region " Private fields "

    ''' <summary>
    ''' The TriState fields start at True, which serves as the "not evaluated yet" marker; the
    ''' getters replace it with the computed state on first use.
    ''' </summary>
    Private genericState As TriState = TriState.[True]
    Private readOnlyState As TriState = TriState.[True]
    Private withEventsState As TriState = TriState.[True]
    Private attributeList As System.Collections.Generic.List(Of AttributeInfo)

    Private strInitExpression As String = Nothing
    Private returnTypeParam As ParamInfo = Nothing
    Private sharedState As TriState = TriState.[True]

    Private ptStartPoint As EditPoint = Nothing
    Private ptEndPoint As EditPoint = Nothing

    Private parentNamespace As CodeNamespace = Nothing
    ''' <summary>
    ''' AssemblyOrFamily is the "not resolved" marker for Accessibility, so a variable whose real
    ''' access is AssemblyOrFamily is looked up again on each call.
    ''' </summary>
    Private vsAccess As vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily

    Private typeParam As TypeParamCollection = Nothing
    Private ownerElement As CodeElement = Nothing

    Private propertyCandidateState As TriState = TriState.[True]
    Private setMethod As MethodMember = Nothing
    Private getMethod As MethodMember = Nothing


#End Region

#Region " Properties "

    ' Get or set XML comment.
    Protected Friend Overrides Property DteDocComment() As String
        Get
            ' Reads and writes go straight to the DTE element without caching, so an assigned
            ' comment is visible on the next read.
            Return Variable.DocComment
        End Get
        Set(ByVal value As String)
            Me.Variable.DocComment = value
        End Set
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this variable is generic (VB).
    ''' </summary>
    ''' <value>
    ''' <b>true</b> if this variable is generic; otherwise, <b>false</b>.
    ''' </value>
    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            ' The first call stores False for a non-generic variable and Unknown for a generic
            ' one; the result is true only for Unknown.
            If genericState = TriState.[True] Then
                If Not Me.Variable2.IsGeneric Then
                    genericState = TriState.[False]
                Else
                    genericState = TriState.Unknown
                End If
            End If
            Return (genericState = TriState.Unknown)
        End Get
    End Property

    ''' <summary>
    ''' Gets 'var' CodeVariable2.
    ''' </summary>
    ''' <value>'var' CodeVariable2.</value>
    ''' <remarks>
    ''' My CodeVariable2 is stored in the MemberElement property.
    ''' </remarks>
    Friend ReadOnly Property Variable2() As EnvDTE80.CodeVariable2
        Get
            ' Returns Nothing instead of throwing when the member element is not a CodeVariable2.
            Try
                Return CType(Me.MemberElement, EnvDTE80.CodeVariable2)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether this variable is read only.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property IsReadOnly() As Boolean
        Get
            Try
                If Me.readOnlyState = TriState.[True] Then
                    ' A case-sensitive text search of the one-line declaration; for example,
                    ' "Public ReadOnly Max As Integer" contains "ReadOnly " and yields true. The
                    ' Boolean is stored through its integer value.
                    Me.readOnlyState = CType(CInt(Me.GetOneLineDeclaration().IndexOf("ReadOnly ") >= 0), TriState)
                End If

                ' Any nonzero stored state counts as read-only. If the declaration cannot be
                ' obtained, the exception lands in the Catch and the getter returns false.
                Return (CInt(Me.readOnlyState) <> 0)
            Catch
            End Try

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether this variable in declared with WithEvents.
    ''' </summary>
    Protected Friend Overridable ReadOnly Property IsWithEvents() As Boolean
        Get
            Try
                If Me.withEventsState = TriState.[True] Then
                    ' Uses the same declaration scan as IsReadOnly, this time for the "WithEvents
                    ' " keyword followed by a space.
                    Me.withEventsState = CType(CInt(Me.GetOneLineDeclaration().IndexOf("WithEvents ") >= 0), TriState)
                End If

                Return (CInt(Me.withEventsState) <> 0)
            Catch
            End Try

            Return False
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Attributes() As System.Collections.Generic.List(Of AttributeInfo)
        Get
            Try
                ' A failed read leaves the list Nothing, so the next call tries again and returns
                ' Nothing if it fails once more.
                If Me.attributeList Is Nothing Then
                    Me.attributeList = AttributeInfo.ReadAttributes(Me.Variable.Attributes)
                End If
                Return Me.attributeList
            Catch
            End Try

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gets init expression.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property InitExpression() As String
        Get
            Try
                If Me.strInitExpression Is Nothing Then
                    ' With no initializer, InitExpression is Nothing and ToString throws. The
                    ' getter then returns String.Empty without caching it, so the read is repeated
                    ' on every call.
                    Me.strInitExpression = Me.Variable.InitExpression.ToString()
                End If

                Return Me.strInitExpression
            Catch
            End Try

            Return String.Empty
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If Me.returnTypeParam Is Nothing Then
                    ' Builds the type description from the variable's CodeTypeRef once and then
                    ' reuses it.
                    Me.returnTypeParam = New ParamInfo(Me.Variable.Type, Me)
                End If

                Return Me.returnTypeParam
            Catch
            End Try

            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Indicates whether this variable is shared (static).
    ''' </summary>
    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                If Me.sharedState = TriState.[True] Then
                    ' The Boolean IsShared is stored as its integer value, and any nonzero stored
                    ' state is reported as shared.
                    Me.sharedState = CType(CInt(Me.Variable.IsShared), TriState)
                End If
                Return (CInt(Me.sharedState) <> 0)
            Catch
            End Try

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets start edit point of this variable.
    ''' </summary>
    ''' <value>Variable's start edit point.</value>
    Protected Friend Overrides Property StartPoint() As EnvDTE.EditPoint
        Get
            Dim pt As EditPoint = Nothing
            Try
                ' A point assigned through the setter takes priority; otherwise a new point is
                ' computed on each call and not cached.
                If Me.ptStartPoint IsNot Nothing Then
                    Return Me.ptStartPoint
                End If

                ' Get default DTE start point.
                pt = Me.MemberElement.StartPoint.CreateEditPoint()

                ' Now create and set own editpoint's properties.
                pt.MoveToLineAndOffset(FindStatementStartLine(pt, pt.Line, Me), 1)
                ' The point is moved to column 1 of the line returned by FindStatementStartLine
                ' and then to the line start. If the code model throws, the point may be Nothing
                ' or only partly positioned.
                pt.StartOfLine()
            Catch
            End Try

            Return pt
        End Get
        Set(ByVal value As EditPoint)
            ' Stores a copy, so later moves of the caller's edit point do not change this
            ' variable's start.
            Me.ptStartPoint = value.CreateEditPoint()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets end edit point of this variable.
    ''' </summary>
    ''' <value>Variable's end edit point.</value>
    Protected Friend Overrides Property EndPoint() As EnvDTE.EditPoint
        Get
            Dim pt As EditPoint = Nothing
            Try
                If Me.ptEndPoint IsNot Nothing Then
                    Return Me.ptEndPoint
                End If

                ' default DTE end point
                pt = Me.MemberElement.EndPoint.CreateEditPoint()
                ' Starts from the DTE end point and lets FindStatementEnd choose the final
                ' position.
                pt = FindStatementEnd(pt)
            Catch
            End Try

            Return pt
        End Get
        Set(ByVal value As EditPoint)
        End Set
    End Property

    ''' <summary>
    ''' CREF prefix for a variable ("F:").
    ''' </summary>
    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            ' "F:" is the documentation-ID prefix for fields, so a cref looks like
            ' "F:Namespace.Type.Field".
            Return "F:"
        End Get
    End Property

    ''' <summary>
    ''' Gets 'var' property (CodeVariable interface).
    ''' </summary>
    ''' <value>'var' CodeVariable.</value>
    ''' <remarks>
    ''' My CodeVariable interface is stored in the MemberElement property.
    ''' </remarks>
    Friend ReadOnly Property Variable() As EnvDTE.CodeVariable
        Get
            Try
                ' Returns Nothing if MemberElement cannot be cast to CodeVariable.
                Return CType(Me.MemberElement, EnvDTE.CodeVariable)
            Catch
            End Try

            Return Nothing
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
        Get
            Try
                If Me.parentNamespace Is Nothing Then
                    ' Search code model for parent elements (namespace must be an immediate parent)
                    Dim element As CodeElement = Me.GetParentElement()
                    ' The namespace is taken only when the parent is a type. Otherwise the field
                    ' stays Nothing and the lookup runs again on the next call.
                    If element.IsCodeType Then
                        Me.parentNamespace = CType(element, CodeType).Namespace
                    End If
                End If

                Return Me.parentNamespace
            Catch
            End Try

            Return Nothing
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            If Me.vsAccess = EnvDTE.vsCMAccess.vsCMAccessAssemblyOrFamily Then

                Dim access As vsCMAccess = Me.Variable.Access

                ' An explicit access level is cached as-is. Default is replaced with the language
                ' default from GetDefaultAccessibility so later calls skip the code-model read.
                If access <> EnvDTE.vsCMAccess.vsCMAccessDefault Then
                    Me.vsAccess = access
                Else
                    ' Default access (in order not to check every time we enter here).
                    Me.vsAccess = GetDefaultAccessibility()
                End If
            End If

            Return Me.vsAccess
        End Get
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Class constructor.
    ''' </summary>
    ''' <param name="repository">Parent code entity repository.</param>
    ''' <param name="projProfile">Project profile.</param>
    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

#End Region

    ''' <summary>
    ''' Gets object containing the variable's type parameters.
    ''' </summary>
    ''' <returns>TypeParamCollection object.</returns>
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        Try
            ' A generic variable gets its type parameters parsed from the declaration text;
            ' otherwise an empty collection is cached. On any exception an empty collection is
            ' cached too, so callers never receive Nothing.
            If Me.typeParam Is Nothing Then

                If Me.IsGeneric Then
                    Me.typeParam = VbParameter.ParseTypeParameters(Me.GetOneLineDeclaration(), Me)
                Else
                    Me.typeParam = New TypeParamCollection
                End If
            End If

            Return Me.typeParam
        Catch
            Me.typeParam = New TypeParamCollection()
            Return Me.typeParam
        End Try
    End Function

    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess

        ' Private is the fallback for classes and modules and also stays in place if reading the
        ' parent throws.
        Dim vsAccess As vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessPrivate

        Try
            If Me.ParentKind = EnvDTE.vsCMElement.vsCMElementStruct Then
                ' Structure members are public by default.
                vsAccess = EnvDTE.vsCMAccess.vsCMAccessPublic

            ElseIf Me.ParentKind = EnvDTE.vsCMElement.vsCMElementEnum Then
                ' An enum member takes its enum's own access level.
                vsAccess = CType(Me.ParentElement, CodeEnum).Access
            End If
        Catch
        End Try

        Return vsAccess
    End Function

    ''' <summary>
    ''' The shared macros must be filled in before the variable-specific template body is expanded.
    ''' </summary>
    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        ' Compile macros common for all entities.
        Me.CompileBasicMacros(template)

        ' Compile macros.
        Return template.GetValue("vbdoc-variable-body", False)
    End Function

    Friend Function GetParentElement() As EnvDTE.CodeElement
        ' The lookup runs once and its result is cached, including the fallback result.
        If Me.ownerElement Is Nothing Then
            Try
                ' First test: do I have as parent a CodeElement...
                Me.ownerElement = Me.MemberElement
                ' The MemberElement is assigned first so that, if both casts below fail, the
                ' result falls back to the variable's own element rather than Nothing.
                Me.ownerElement = CType(Me.Variable.Parent, CodeElement)
            Catch
                Try
                    ' Second test: ... or a CodeElements?
                    Me.ownerElement = CType(CType(Me.Variable.Parent, CodeElements).Parent, CodeElement)
                Catch
                End Try
            End Try
        End If
        Return Me.ownerElement
    End Function

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Try
            ' If the auto-comment settings throw, the Catch falls through and the function returns
            ' Nothing.
            Return Me.UserPreferences.fieldAutoCommentSettings.GetComment(Me)
        Catch
        End Try
    End Function

    Friend Function TryResolveDependencyProperty() As Boolean
        Try
            Dim shortPropname As String
            Dim result As Boolean = False
            ' The state is marked as evaluated before any early return, so IsPropertyCandidate
            ' does not run this lookup again.
            Me.propertyCandidateState = TriState.[False]
            ' The name must end with "Property" and be longer than it. For example,
            ' "TitleProperty" passes and gives "Title", while a field named just "Property" is
            ' rejected.
            If Not Me.Name.EndsWith("Property") OrElse (Me.Name.Length <= "Property".Length) Then
                Return False
            End If
            shortPropname = Me.Name.Substring(0, Me.Name.Length - "Property".Length)
            If Me.ReturnTypeParameter.TypeRef.FullName <> "System.Windows.DependencyProperty" Then
                Return False
            End If
            ' Looks for a parameterless property named "Title" in the same parent. When found, the
            ' property gets a back-link to this field, and the state becomes Unknown to mark the
            ' field as a candidate.
            Dim key As String = (Me.ParentCrefId & "." & shortPropname)
            Dim propElement As CodeMember2 = Me.Repository._properties.GetByParameterlessId(key)
            If propElement Is Nothing Then
                Me.propertyCandidateState = TriState.[False]
            Else
                result = True
                DirectCast(propElement, PropertyDocumenter).DependencyProperty = Me
                Me.propertyCandidateState = TriState.Unknown
            End If
            ' Set/Get method pairs such as "SetTitle" and "GetTitle" in the parent are taken as
            ' accessors. Finding either one makes the result true even when no property was found,
            ' although the candidate state then stays False.
            Dim keySet As String = ((Me.ParentCrefId & ".Set") & shortPropname)
            Dim propSet As CodeMember2 = Me.Repository._methods.GetByParameterlessId(keySet)
            If propSet IsNot Nothing Then
                result = True
                Me.setMethod = DirectCast(propSet, MethodMember)
            End If
            Dim keyGet As String = ((Me.ParentCrefId & ".Get") & shortPropname)
            propSet = Me.Repository._methods.GetByParameterlessId(keyGet)
            If propSet IsNot Nothing Then
                result = True
                Me.getMethod = DirectCast(propSet, MethodMember)
            End If
            ' Any exception ends in the Catch, which falls through so the function returns False.
            Return result
        Catch
        End Try
    End Function

    Friend Function ParseDependencyOptions() As EntryCollection
        Dim list As EntryCollection
        Try
            list = New EntryCollection()
            Dim dpOption As FrameworkMetadataOptions.DpMetadataOptionInfo
            ' Each metadata option found in the field's initializer text becomes a labelled cref
            ' link. An exception leaves the function returning Nothing instead of a partial list.
            For Each dpOption In FrameworkMetadataOptions.FindMatchingOptions(Me.InitExpression)
                Dim reference As New DocReference(Me.Repository)
                reference.Label = dpOption.Label
                reference.CrefName = dpOption.Cref
                list.Add(reference)
            Next
            Return list
        Catch
        End Try
    End Function

    Friend ReadOnly Property IsPropertyCandidate() As Boolean
        Get
            Try
                ' Runs the resolution at most once and then reports the state it left, which is
                ' False unless a matching property was found.
                If Me.propertyCandidateState = TriState.[True] Then
                    Me.TryResolveDependencyProperty()
                End If
                Return (CInt(Me.propertyCandidateState) <> 0)
            Catch
            End Try
        End Get
    End Property

    Friend ReadOnly Property HasAccessors() As Boolean
        Get
            ' This reads only the cached accessors, so it stays false until
            ' TryResolveDependencyProperty has run.
            Return ((Me.SetAccessor IsNot Nothing) OrElse (Me.GetAccessor IsNot Nothing))
        End Get
    End Property

    Friend ReadOnly Property SetAccessor() As MethodMember
        Get
            ' Set only by TryResolveDependencyProperty when a matching Set method exists.
            Return Me.setMethod
        End Get
    End Property

    Friend ReadOnly Property GetAccessor() As MethodMember
        Get
            ' Set only by TryResolveDependencyProperty when a matching Get method exists.
            Return Me.getMethod
        End Get
    End Property
End Class
