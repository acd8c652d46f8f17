' Builds declaration text and short title text in C++/CLI syntax for a documented code member,
' picking a formatter from the member's runtime type. GetDeclaration and GetTitleText dispatch to
' one builder per member kind. Each builder assembles attributes, generic header, access modifier,
' modifiers, type names and parameters in a fixed order. Type references go through GetTypeName,
' which turns them into converter-produced links with generic arguments, a ^ handle and array
' wrapping. Output carries markers such as $EOL$ for line breaks and $i$...$ii$ around parameter
' names, and literal dollar signs are doubled. The member, its project settings and the text
' converter are fixed at construction and shared by every call.
Option Explicit On

Imports System.Text
Imports EnvDTE
Imports EnvDTE80

Imports Zalnolor.VSdocman.Settings

''' <summary>
''' The only state is the three read-only references set in the constructor, so one instance can be
''' asked for its declaration and title repeatedly. Each builder allocates its own StringBuilder.
''' </summary>
Friend Class CppDeclarationBuilder
    Implements ITextSource

#Region "Member variables"
    ''' <summary>
    ''' The member being described. Every builder reads it, and some cast it to the concrete kind
    ''' that the dispatch in GetDeclaration or GetTitleText has already tested for.
    ''' </summary>
    Private ReadOnly _member As CodeMember2

    ''' <summary>
    ''' Project profile read for attribute removal and for which access levels are documented (see
    ''' IsAccessDocumented).
    ''' </summary>
    Private ReadOnly _settings As ProjectProfile
    ''' <summary>
    ''' Turns DocReference links into output text. It is used for type names and for dependency
    ''' property accessor links.
    ''' </summary>
    Private ReadOnly _converter As ITextConverter
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Settings and converter come from the member's own project and repository, so both must be
    ''' available on the member when this runs.
    ''' </summary>
    Public Sub New(ByVal codeMember As CodeMember2)
        Me._member = codeMember
        Me._settings = codeMember.ProjectSettings
        Me._converter = Me._member.Repository.TextConverter
    End Sub

#End Region

#Region "Interface methods"

    Friend Function GetDeclaration() As String Implements ITextSource.GetDeclaration
        Dim declaration As String = String.Empty
        ' Auto-refresh is switched off while the text is built and set back to its saved value
        ' before returning, so callers afterwards see the setting as it was before.
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        ' Select Case True runs only the first case whose type test succeeds, so a member passing
        ' several tests gets the earliest formatter; keep the order when adding kinds. Enums,
        ' namespaces and any kind matching no case return the empty string.
        Select Case True
            Case TypeOf Me._member Is OperatorMember
                declaration = Me.GetOperatorSyntax()
            Case TypeOf Me._member Is OperatorMethod
                declaration = Me.GetOperatorSyntax()
            Case TypeOf Me._member Is MethodMember
                declaration = Me.GetMethodSyntax()
            Case TypeOf Me._member Is PropertyElement
                declaration = Me.GetPropertyElementSyntax()
            Case TypeOf Me._member Is PropertyDocumenter
                declaration = Me.GetPropertySyntax()
            Case TypeOf Me._member Is EventMember
                declaration = Me.GetEventSyntax()
            Case TypeOf Me._member Is DelegateMember
                declaration = Me.GetDelegateSyntax()
            Case TypeOf Me._member Is MethodDocumentation
                declaration = Me.GetDeclareSyntax()
            Case TypeOf Me._member Is FieldDocElement
                ' This kind is rendered as a constant with const and an initializer, while
                ' VariableElement below gets plain field syntax.
                declaration = Me.GetConstantSyntax()
            Case TypeOf Me._member Is VariableElement
                declaration = Me.GetFieldSyntax()
            Case TypeOf Me._member Is EnumDocElement
                declaration = String.Empty
            Case TypeOf Me._member Is StructureDocElement
                declaration = Me.GetStructureSyntax()
            Case TypeOf Me._member Is ClassElement
                declaration = Me.GetClassSyntax()
            Case TypeOf Me._member Is InterfaceElement
                declaration = Me.GetInterfaceSyntax()
            Case TypeOf Me._member Is NamespaceDocElement
                declaration = String.Empty
        End Select
        HelpSettings.AutoRefresh = savedAutoRefresh
        Return declaration
    End Function

    ''' <summary>
    ''' Only operators, methods, properties and events produce a title; every other kind falls
    ''' through to the empty string. Titles list parameter types without names and carry no accessor
    ''' block.
    ''' </summary>
    Friend Function GetTitleText() As String Implements ITextSource.GetTitleText
        Dim title As String = String.Empty
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Select Case True
            Case TypeOf Me._member Is OperatorMember
                title = Me.GetOperatorShortSyntax()
            Case TypeOf Me._member Is OperatorMethod
                title = Me.GetOperatorShortSyntax()
            Case TypeOf Me._member Is MethodMember
                title = Me.GetMethodShortSyntax()
            Case TypeOf Me._member Is PropertyDocumenter
                title = Me.GetPropertyShortSyntax()
            Case TypeOf Me._member Is EventMember
                title = Me.GetEventShortSyntax()
            Case Else
                title = String.Empty
        End Select
        HelpSettings.AutoRefresh = savedAutoRefresh
        Return title
    End Function

#End Region

#Region "Type names"

    ''' <summary>
    ''' Maps Visual Basic and CLR primitive names to C++ spellings using exact, case-sensitive
    ''' matches: Int32 gives int, Int64 gives long long and Date gives DateTime. Any other name is
    ''' returned with each dot turned into ::, so System.Text.StringBuilder becomes
    ''' System::Text::StringBuilder, and a dotless name such as int passes through unchanged.
    ''' </summary>
    Friend Shared Function ConvertVbTypeName(ByVal vbTypeName As String) As String
        Dim result As String = String.Empty
        Dim expression As String = vbTypeName
        If ((expression = "Integer") OrElse (expression = "Int32")) Then
            result = "int"
        ElseIf ((expression = "Short") OrElse (expression = "Int16")) Then
            result = "short"
        ElseIf ((expression = "Long") OrElse (expression = "Int64")) Then
            result = "long long"
        ElseIf ((expression = "Char") OrElse (expression = "Double")) Then
            result = vbTypeName.ToLower()
        ElseIf (expression = "Boolean") Then
            result = "bool"
        ElseIf (expression = "Single") Then
            result = "float"
        ElseIf (expression = "Object") Then
            result = "object"
        ElseIf (expression = "Void") Then
            result = "void"
        ElseIf (expression = "Date") Then
            result = "DateTime"
        Else
            Return vbTypeName.Replace(".", "::")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns True only when the name is none of the listed C++ keyword names. The
    ''' comparison is case-sensitive.
    ''' </summary>
    Friend Shared Function IsPrimitiveType(ByVal typeName As String) As Boolean
        Dim expression As String = typeName
        Return ((expression <> "int") AndAlso ((expression <> "short") AndAlso ((expression <> "long") AndAlso (expression <> "long long") AndAlso ((expression <> "char") AndAlso ((expression <> "double") AndAlso ((expression <> "bool") AndAlso ((expression <> "float") AndAlso (expression <> "void"))))))))
    End Function

    ''' <summary>
    ''' Normalizes an initializer for display. It trims the text, doubles each dollar sign (the
    ''' character that delimits markers such as $EOL$), and maps False, True and Nothing to false,
    ''' true and null. For example " True " gives true, 10 stays 10, and a$b becomes a$$b.
    ''' </summary>
    Friend Shared Function FormatConstantValue(ByVal value As String) As String
        Try
            value = value.Trim.Replace("$", "$$")
            Dim expression As String = value
            If (expression = "False") Then
                Return "false"
            End If
            If (expression = "True") Then
                Return "true"
            End If
            If (expression = "Nothing") Then
                Return "null"
            End If
            Return value
        Catch ex As Exception
            Return value
        End Try
    End Function
#End Region

#Region "Modifiers and attributes"

    ''' <summary>
    ''' Access keyword for type declarations: a plain word followed by a space, with no colon.
    ''' Members of an interface get none. Friend maps to private here, and Protected Friend maps to
    ''' public protected.
    ''' </summary>
    Private Function GetTypeAccessModifier() As String
        Try
            ' Reading ParentKind can throw for some elements. The empty Catch treats that as not
            ' being in an interface and falls through to the accessibility switch.
            If (Me._member.ParentKind = vsCMElement.vsCMElementInterface) Then
                Return String.Empty
            End If
        Catch
        End Try
        Select Case Me._member.Accessibility
            Case vsCMAccess.vsCMAccessProjectOrProtected
                Return "public protected "
            Case vsCMAccess.vsCMAccessPrivate
                Return "private "
            Case vsCMAccess.vsCMAccessPublic
                Return "public "
            Case vsCMAccess.vsCMAccessProject
                Return "private "
            Case vsCMAccess.vsCMAccessProtected
                Return "protected "
            Case Else
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Member form of the access keyword, ending in a colon like a C++ access label. Here Friend
    ''' becomes public private:, unlike the type form's private. Access values without a case yield
    ''' an empty string.
    ''' </summary>
    Private Function GetMemberAccessModifier() As String
        Try
            If (Me._member.ParentKind = vsCMElement.vsCMElementInterface) Then
                Return String.Empty
            End If
        Catch
        End Try
        Select Case Me._member.Accessibility
            Case vsCMAccess.vsCMAccessProjectOrProtected
                Return "public protected: "
            Case vsCMAccess.vsCMAccessPrivate
                Return "private: "
            Case vsCMAccess.vsCMAccessPublic
                Return "public: "
            Case vsCMAccess.vsCMAccessProject
                Return "public private: "
            Case vsCMAccess.vsCMAccessProtected
                Return "protected: "
            Case Else
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Same mapping as GetMemberAccessModifier, but applied to an accessor's own access level. That
    ''' level is passed in because a getter or setter may differ from its property.
    ''' </summary>
    Private Function GetAccessorAccessModifier(ByVal access As vsCMAccess) As String
        Try
            If (Me._member.ParentKind = vsCMElement.vsCMElementInterface) Then
                Return String.Empty
            End If
        Catch
        End Try
        Select Case access
            Case vsCMAccess.vsCMAccessProjectOrProtected
                Return "public protected: "
            Case vsCMAccess.vsCMAccessPrivate
                Return "private: "
            Case vsCMAccess.vsCMAccessPublic
                Return "public: "
            Case vsCMAccess.vsCMAccessProject
                Return "public private: "
            Case vsCMAccess.vsCMAccessProtected
                Return "protected: "
            Case Else
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Formats the member's own attributes. Parameters call FormatAttributes directly with their
    ''' own lists.
    ''' </summary>
    Private Function GetAttributes() As String
        Return Me.FormatAttributes(Me._member.Attributes)
    End Function

    ''' <summary>
    ''' Renders each attribute as [Target: Name(Value)] followed by a line-break marker; with an
    ''' empty target, name ObsoleteAttribute and value "Old" give [Obsolete("Old")]$EOL$. Returns
    ''' empty for a Nothing or empty list and when the profile removes attributes. If any attribute
    ''' throws, it also returns empty and discards the part already built.
    ''' </summary>
    Private Function FormatAttributes(ByVal attributes As List(Of AttributeInfo)) As String
        If ((Not attributes Is Nothing) AndAlso (attributes.Count <> 0)) Then
            If Not Me._settings.removeAttributes Then
                Try
                    Dim builder As New StringBuilder
                    For Each attrib As AttributeInfo In attributes
                        'Remove 'Attribute' ending from attribute name.
                        Dim attributeName As String = attrib.Name
                        ' The suffix is 9 characters long, so ObsoleteAttribute becomes Obsolete,
                        ' and a name that is exactly Attribute becomes empty.
                        If attributeName.EndsWith("Attribute") Then
                            attributeName = attributeName.Substring(0, attributeName.Length - 9)
                        End If

                        builder.Append("[")
                        If attrib.Target.Length > 0 Then
                            builder.Append(attrib.Target)
                            builder.Append(": ")
                        End If
                        builder.Append(attributeName)
                        builder.Append("(")
                        ' The argument text gets its dollar signs doubled like constant values.
                        ' The name and target are appended as they are.
                        builder.Append(attrib.Value.Replace("$", "$$"))
                        builder.Append(")]")
                        builder.Append("$EOL$")
                    Next
                    Return builder.ToString
                Catch
                    Return String.Empty
                End Try
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Yields [Extension()] plus a line-break marker, or an empty string. The whole build is
    ''' guarded, so an exception during the attribute lookup returns empty instead of propagating.
    ''' </summary>
    Private Function GetExtensionAttribute() As String
        Try
            Dim builder As New StringBuilder
            If ((Not Me._settings.removeAttributes) AndAlso Me._member.FindAttribute("System.Runtime.CompilerServices.ExtensionAttribute") Is Nothing) Then
                builder.Append("[Extension()]")
                builder.Append("$EOL$")
            End If
            Return builder.ToString
        Catch
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Member declarations"

    ''' <summary>
    ''' Declare statements come out as static extern functions. Visual Basic declares get a
    ''' DllImport line first. For example, library mylib, Ansi conversion and alias DoIt give
    ''' [DllImport("mylib", CharSet = Ansi, EntryPoint = "DoIt")] followed by a line break.
    ''' </summary>
    Private Function GetDeclareSyntax() As String
        Dim builder As New StringBuilder
        Dim declareMember As MethodDocumentation = CType(Me._member, MethodDocumentation)
        builder.Append(Me.GetAttributes)
        If declareMember.IsVisualBasic Then
            builder.Append("[DllImport(""")
            builder.Append(declareMember.Library)
            builder.Append(""""c)
            ' Only Ansi and Unicode add a CharSet argument; any other conversion mode leaves the
            ' DllImport without one.
            Select Case declareMember.TextConversion
                Case MethodDocumentation.TextConversionMode.Ansi
                    builder.Append(", CharSet = Ansi")
                Case MethodDocumentation.TextConversionMode.Unicode
                    builder.Append(", CharSet = Unicode")
            End Select
            ' EntryPoint is written only when the alias is non-empty.
            If (declareMember.Alias.Length > 0) Then
                builder.Append(", EntryPoint = """)
                builder.Append(declareMember.Alias)
                builder.Append(""""c)
            End If
            builder.Append(")]$EOL$")
        End If
        builder.Append(Me.GetMemberAccessModifier())
        builder.Append("$EOL$")
        builder.Append("static ")
        ' Overridable and MustOverride both become virtual. MustOverride also adds abstract after
        ' the parameter list, and NotOverridable adds sealed there.
        If (declareMember.IsOverridable Or declareMember.IsMustOverride) Then
            builder.Append("virtual ")
        End If
        builder.Append("extern ")
        builder.Append(Me.GetTypeName(declareMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(declareMember.PureName)
        builder.Append("("c)
        builder.Append(Me.GetParameters)
        builder.Append(") ")
        If declareMember.IsMustOverride Then
            builder.Append("abstract ")
        End If
        If declareMember.IsNotOverridable Then
            builder.Append("sealed ")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Delegates follow the method layout with the delegate keyword: generic header, access label
    ''' and line break, then return type, name and the full parameter list.
    ''' </summary>
    Private Function GetDelegateSyntax() As String
        Dim builder As New StringBuilder
        Dim delegateMember As DelegateMember = CType(Me._member, DelegateMember)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetGenericDeclaration)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        builder.Append("delegate ")
        builder.Append(Me.GetTypeName(delegateMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(delegateMember.PureName)
        builder.Append("("c)
        builder.Append(Me.GetParameters)
        builder.Append(") ")
        If delegateMember.IsMustOverride Then
            builder.Append("abstract")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Events not from Visual Basic use the event's own type. For Visual Basic events, a handler
    ''' type named after the event is synthesized. Event Changed yields event ChangedEventHandler^
    ''' Changed { with add and remove accessors taking that handler. This is followed by a delegate
    ''' void ChangedEventHandler(...) line built from the event's parameters.
    ''' </summary>
    Private Function GetEventSyntax() As String
        Dim builder As New StringBuilder
        Dim eventMember As EventMember = CType(Me._member, EventMember)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        builder.Append("event ")
        If Not eventMember.IsVisualBasic Then
            builder.Append(Me.GetTypeName(eventMember.ReturnTypeParameter.TypeRef))
            builder.Append(" ")
        Else
            builder.Append(eventMember.PureName)
            builder.Append("EventHandler^ ")
        End If
        builder.Append(eventMember.PureName)
        builder.Append(" {")
        builder.Append("$EOL$")
        If eventMember.IsVisualBasic Then
            builder.Append("   void add (")
            builder.Append(eventMember.PureName)
            builder.Append("EventHandler^ value);")
            builder.Append("$EOL$")
            builder.Append("   void remove (")
            builder.Append(eventMember.PureName)
            builder.Append("EventHandler^ value);")
            builder.Append("$EOL$")
        End If
        builder.Append("}")
        If eventMember.IsVisualBasic Then
            builder.Append("$EOL$")
            builder.Append("delegate void ")
            builder.Append(eventMember.PureName)
            builder.Append("EventHandler(")
            builder.Append(Me.GetParameters)
            builder.Append(")")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Title form: access label, the event keyword and the handler type, with no accessor block or
    ''' delegate line. A non-Visual Basic event type goes through ConvertVbTypeName on its short
    ''' name instead of becoming a link.
    ''' </summary>
    Private Function GetEventShortSyntax() As String
        Dim builder As New StringBuilder
        Dim eventMember As EventMember = CType(Me._member, EventMember)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("event ")
        If Not eventMember.IsVisualBasic Then
            builder.Append(ConvertVbTypeName(eventMember.ReturnTypeParameter.TypeRef.ShortName))
            builder.Append(" ")
        Else
            builder.Append(eventMember.PureName)
            builder.Append("EventHandler^ ")
        End If
        builder.Append(eventMember.PureName)
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Assembles the property's type, name, optional index brackets and an accessor block.
    ''' paraModifierGet starts as Nothing and is passed ByRef to both accessor builders. The
    ''' parameter text is therefore built by whichever builder first calls GetParameters and reused
    ''' by the other.
    ''' </summary>
    Private Function GetPropertySyntax() As String
        Dim builder As New StringBuilder
        Dim paraModifierGet As String = Nothing

        Dim propertyMember As PropertyDocumenter = CType(Me._member, PropertyDocumenter)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        ' Shared properties, and properties whose member is in a module, are emitted as static.
        If Not propertyMember.IsShared Then
            If Me._member.IsModule Then
                builder.Append("static ")
            End If
        Else
            builder.Append("static ")
        End If
        If (propertyMember.IsOverridable Or propertyMember.IsMustOverride) Then
            builder.Append("virtual ")
        End If
        builder.Append("property ")
        builder.Append(Me.GetTypeName(propertyMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(propertyMember.PureName)
        ' Indexed properties list parameter types in brackets, so a property Item taking one
        ' Integer gives Item[int].
        If (propertyMember.GetParamCollection.Count > 0) Then
            builder.Append("[")
            builder.Append(Me.GetParameterTypes)
            builder.Append("]")
        End If
        builder.Append(" {")
        builder.Append("$EOL$")
        Dim getterPrinted As Boolean = False
        Dim getterText As String = Me.GetPropertyGetter(propertyMember, paraModifierGet)
        ' An accessor dropped by the access filter returns empty text, so it is skipped together
        ' with its sealed and abstract suffixes.
        If (getterText.Length > 0) Then
            builder.Append(getterText)
            If propertyMember.IsNotOverridable Then
                builder.Append(" sealed ")
            End If
            If propertyMember.IsMustOverride Then
                builder.Append(" abstract")
            End If
            getterPrinted = True
        End If
        Dim setterText As String = Me.GetPropertySetter(propertyMember, paraModifierGet)
        If (setterText.Length > 0) Then
            ' The line break between accessors is added only after a printed getter, so a property
            ' with only a setter starts directly with set.
            If getterPrinted Then
                builder.Append("$EOL$")
            End If
            builder.Append(setterText)
            If propertyMember.IsNotOverridable Then
                builder.Append(" sealed ")
            End If
            If propertyMember.IsMustOverride Then
                builder.Append(" abstract")
            End If
        End If
        builder.Append("$EOL$}")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Builds " &lt;type&gt; get(&lt;params&gt; );". An access label is added only when the
    ''' getter's access differs from the property's. If that differing access is excluded by the
    ''' profile and the property is not in an interface, the getter is omitted entirely, before any
    ''' parameters are computed.
    ''' </summary>
    Private Function GetPropertyGetter(ByVal propertyMember As PropertyDocumenter, ByRef parameters As String) As String
        If Not propertyMember.HasGetter Then
            Return String.Empty
        End If
        Dim builder As New StringBuilder
        builder.Append(" ")
        If propertyMember.GetterAccess <> propertyMember.Accessibility Then
            Dim isInterfaceMember As Boolean = False
            Try
                If (Me._member.ParentKind = vsCMElement.vsCMElementInterface) Then
                    isInterfaceMember = True
                End If
            Catch
            End Try
            If (Not isInterfaceMember AndAlso Not Me.IsAccessDocumented(propertyMember.GetterAccess)) Then
                Return String.Empty
            End If
            builder.Append(Me.GetAccessorAccessModifier(propertyMember.GetterAccess))
        End If
        builder.Append(Me.GetTypeName(propertyMember.ReturnTypeParameter.TypeRef))
        builder.Append(" get")
        builder.Append("(")
        ' Computes the shared parameter text on first use; the ByRef argument lets
        ' GetPropertySetter reuse it.
        If (parameters Is Nothing) Then
            parameters = Me.GetParameters
        End If
        builder.Append(parameters)
        builder.Append(" );")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Builds the set accessor: the property's index parameters, then value of the property's type
    ''' as the last parameter. It uses the same access filtering as the getter.
    ''' </summary>
    Private Function GetPropertySetter(ByVal propertyMember As PropertyDocumenter, ByRef parameters As String) As String
        If Not propertyMember.HasSetter Then
            Return String.Empty
        End If
        Dim builder As New StringBuilder
        builder.Append(" ")
        If propertyMember.SetterAccess <> propertyMember.Accessibility Then
            Dim isInterfaceMember As Boolean = False
            Try
                If (Me._member.ParentKind = vsCMElement.vsCMElementInterface) Then
                    isInterfaceMember = True
                End If
            Catch
            End Try
            If (Not isInterfaceMember AndAlso Not Me.IsAccessDocumented(propertyMember.SetterAccess)) Then
                Return String.Empty
            End If
            builder.Append(Me.GetAccessorAccessModifier(propertyMember.SetterAccess))
        End If
        builder.Append("void set")
        builder.Append("(")
        If (parameters Is Nothing) Then
            parameters = Me.GetParameters
        End If
        ' Non-empty GetParameters text ends with the five-character $EOL$ marker. Cutting those
        ' five characters lets a comma and the value parameter follow on a new line. For example,
        ' "$EOL$   int $i$index$ii$$EOL$" becomes "$EOL$   int $i$index$ii$" plus a comma.
        If (parameters.Length > 0) Then
            builder.Append(parameters.Substring(0, (parameters.Length - 5)))
            builder.Append(",")
        End If
        builder.Append("$EOL$")
        builder.Append("   ")
        builder.Append(Me.GetTypeName(propertyMember.ReturnTypeParameter.TypeRef))
        builder.Append(" value")
        builder.Append("$EOL$")
        builder.Append(" );")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Dependency property elements get no declaration. Instead they get a see-also marker followed
    ''' by links to their get and set accessor methods, labelled with the accessor names and
    ''' separated by a comma when both exist.
    ''' </summary>
    Private Function GetPropertyElementSyntax() As String
        Dim builder As New StringBuilder
        Dim propertyElement As PropertyElement = CType(Me._member, PropertyElement)
        builder.Append("$TEXT-SEE$ ")
        If propertyElement.HasGetter Then
            Dim getterLink As New DocReference(propertyElement.DependencyProperty.GetAccessor, Me._member)
            getterLink.Label = propertyElement.DependencyProperty.GetAccessor.PureName
            builder.Append(Me._converter.ConvertItem(getterLink))
        End If
        If propertyElement.HasSetter Then
            If propertyElement.HasGetter Then
                builder.Append(", ")
            End If
            Dim setterLink As New DocReference(propertyElement.DependencyProperty.SetAccessor, Me._member)
            setterLink.Label = propertyElement.DependencyProperty.SetAccessor.PureName
            builder.Append(Me._converter.ConvertItem(setterLink))
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Maps each access level to its documentation switch in the profile: Private to comPrivate,
    ''' Friend to comFriend, Protected Friend to comProtectedFriend, and so on. Any access level
    ''' without a case counts as not documented.
    ''' </summary>
    Private Function IsAccessDocumented(ByVal access As vsCMAccess) As Boolean
        Select Case access
            Case vsCMAccess.vsCMAccessPrivate
                If Not Me._settings.comPrivate Then
                    Return False
                End If
                Exit Select
            Case vsCMAccess.vsCMAccessPublic
                If Not Me._settings.comPublic Then
                    Return False
                End If
                Exit Select
            Case vsCMAccess.vsCMAccessProject
                If Not Me._settings.comFriend Then
                    Return False
                End If
                Exit Select
            Case vsCMAccess.vsCMAccessProtected
                If Not Me._settings.comProtected Then
                    Return False
                End If
                Exit Select
            Case vsCMAccess.vsCMAccessProjectOrProtected
                If Not Me._settings.comProtectedFriend Then
                    Return False
                End If
                Exit Select
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Title form of GetPropertySyntax: the same attributes, prefix, type, name and index brackets,
    ''' but no accessor block.
    ''' </summary>
    Private Function GetPropertyShortSyntax() As String
        Dim builder As New StringBuilder
        Dim propertyMember As PropertyDocumenter = CType(Me._member, PropertyDocumenter)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        If Not propertyMember.IsShared Then
            If Me._member.IsModule Then
                builder.Append("static ")
            End If
        Else
            builder.Append("static ")
        End If
        If (propertyMember.IsOverridable Or propertyMember.IsMustOverride) Then
            builder.Append("virtual ")
        End If
        builder.Append("property ")
        builder.Append(Me.GetTypeName(propertyMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(propertyMember.PureName)
        If (propertyMember.GetParamCollection.Count > 0) Then
            builder.Append("[")
            builder.Append(Me.GetParameterTypes)
            builder.Append("]")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Full method declaration. In order: attributes, the optional extension attribute, generic
    ''' header with constraints, access label and line break, then static, virtual, return type and
    ''' name, the parameter list, and abstract or sealed.
    ''' </summary>
    Private Function GetMethodSyntax() As String
        Dim builder As New StringBuilder
        Dim methodMember As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetAttributes)
        If methodMember.IsExtensionMethod Then
            builder.Append(Me.GetExtensionAttribute)
        End If
        builder.Append(Me.GetGenericDeclaration)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        If methodMember.IsShared Then
            builder.Append("static ")
        ElseIf Me._member.IsModule Then
            builder.Append("static ")
        End If
        If (methodMember.IsOverridable Or methodMember.IsMustOverride) Then
            builder.Append("virtual ")
        End If

        ' Constructors print the containing type's name with no return type, so a constructor of
        ' Widget gives Widget( ... ).
        If (methodMember.FunctionKind <> vsCMFunction.vsCMFunctionConstructor) Then
            builder.Append(Me.GetTypeName(methodMember.ReturnTypeParameter.TypeRef))
            builder.Append(" ")
            builder.Append(methodMember.PureName)
        Else
            builder.Append(methodMember.ParentName)
        End If
        builder.Append("(")
        builder.Append(Me.GetParameters)
        builder.Append(") ")
        If methodMember.IsMustOverride Then
            builder.Append("abstract ")
        End If
        If methodMember.IsNotOverridable Then
            builder.Append("sealed ")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Title form. It uses GetGenericParameters (no constraints or line break), the plain converted
    ''' short return type, and parameter types only. A public shared Function Parse with a ByRef
    ''' second Integer argument gives public: static int Parse(String, int&amp;).
    ''' </summary>
    Private Function GetMethodShortSyntax() As String
        Dim builder As New StringBuilder
        Dim methodMember As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetGenericParameters)
        builder.Append(Me.GetMemberAccessModifier)
        If Not methodMember.IsShared Then
            If Me._member.IsModule Then
                builder.Append("static ")
            End If
        Else
            builder.Append("static ")
        End If
        If (methodMember.IsOverridable Or methodMember.IsMustOverride) Then
            builder.Append("virtual ")
        End If

        If (methodMember.FunctionKind = vsCMFunction.vsCMFunctionConstructor) Then
            builder.Append(methodMember.ParentName)
        Else
            builder.Append(ConvertVbTypeName(methodMember.ReturnTypeParameter.TypeRef.ShortName))
            builder.Append(" ")
            builder.Append(methodMember.PureName)
        End If
        builder.Append("(")
        builder.Append(Me.GetParameterTypes)
        builder.Append(")")
        If methodMember.IsMustOverride Then
            builder.Append(" abstract ")
        End If
        If methodMember.IsNotOverridable Then
            builder.Append(" sealed ")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Operator declaration: an Addition operator gives static &lt;type&gt; operator +( ... ), and
    ''' an Implicit conversion to Integer gives static implicit operator int( ... ). The operator
    ''' kind comes from OperatorName or Kind depending on the member type, and stays 0 when the
    ''' member is neither.
    ''' </summary>
    Private Function GetOperatorSyntax() As String
        Dim builder As New StringBuilder
        Dim methodMember As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetAttributes)
        If methodMember.IsExtensionMethod Then
            builder.Append(Me.GetExtensionAttribute)
        End If
        builder.Append(Me.GetGenericDeclaration)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        If Not methodMember.IsShared Then
            If Me._member.IsModule Then
                builder.Append("static ")
            End If
        Else
            builder.Append("static ")
        End If

        Dim funcOperator As OperatorKind = 0
        If (TypeOf methodMember Is OperatorMember) Then
            funcOperator = CType(methodMember, OperatorMember).OperatorName
        ElseIf (TypeOf methodMember Is OperatorMethod) Then
            funcOperator = CType(methodMember, OperatorMethod).Kind
        End If
        ' Conversion operators put explicit or implicit and then operator before the return type,
        ' which then serves as the operator's name. The symbol lookup returns empty for these
        ' kinds, so nothing follows the type.
        Dim isConversion As Boolean = False
        Select Case funcOperator
            Case OperatorKind.Implicit
                builder.Append("implicit ")
                isConversion = True
                Exit Select
            Case OperatorKind.Explicit
                builder.Append("explicit ")
                isConversion = True
                Exit Select
        End Select
        If isConversion Then
            builder.Append("operator ")
        End If
        builder.Append(Me.GetTypeName(methodMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        If Not isConversion Then
            builder.Append("operator ")
        End If
        builder.Append(Me.GetOperatorSymbol(funcOperator))
        builder.Append("(")
        builder.Append(Me.GetParameters)
        builder.Append(") ")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Title form of GetOperatorSyntax. It uses generic parameters without constraints and
    ''' parameter types instead of the full parameter list, with the same keyword ordering for
    ''' conversions.
    ''' </summary>
    Private Function GetOperatorShortSyntax() As String
        Dim builder As New StringBuilder
        Dim methodMember As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetGenericParameters)
        builder.Append(Me.GetMemberAccessModifier)
        If Not methodMember.IsShared Then
            If Me._member.IsModule Then
                builder.Append("static ")
            End If
        Else
            builder.Append("static ")
        End If

        Dim funcOperator As OperatorKind = 0
        If (TypeOf methodMember Is OperatorMember) Then
            funcOperator = CType(methodMember, OperatorMember).OperatorName
        ElseIf (TypeOf methodMember Is OperatorMethod) Then
            funcOperator = CType(methodMember, OperatorMethod).Kind
        End If
        Dim isConversion As Boolean = False
        If (funcOperator = OperatorKind.Explicit) Then
            builder.Append("explicit ")
            isConversion = True
        ElseIf (funcOperator = OperatorKind.Implicit) Then
            builder.Append("implicit ")
            isConversion = True
        End If
        If isConversion Then
            builder.Append("operator ")
        End If
        builder.Append(Me.GetTypeName(methodMember.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        If Not isConversion Then
            builder.Append("operator ")
        End If
        builder.Append(Me.GetOperatorSymbol(funcOperator))
        builder.Append("(")
        builder.Append(Me.GetParameterTypes)
        builder.Append(")")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Explicit and Implicit map to empty because conversion operators print the target type
    ''' instead. Several kinds share the same symbol. Any kind without a case leaves the symbol as
    ''' Nothing, and appending Nothing adds no text.
    ''' </summary>
    Private Function GetOperatorSymbol(ByVal kind As OperatorKind) As String
        Dim symbol As String
        Select Case kind
            Case OperatorKind.Addition
                symbol = "+"
                Exit Select
            Case OperatorKind.BitwiseAnd
                symbol = "&"
                Exit Select
            Case OperatorKind.BitwiseOr
                symbol = "|"
                Exit Select
            Case OperatorKind.Concatenate
                symbol = "+"
                Exit Select
            Case OperatorKind.Decrement
                symbol = "--"
                Exit Select
            Case OperatorKind.Division
                symbol = "/"
                Exit Select
            Case OperatorKind.Equality
                symbol = "=="
                Exit Select
            Case OperatorKind.ExclusiveOr
                symbol = "^"
                Exit Select
            Case OperatorKind.Explicit
                symbol = String.Empty
                Exit Select
            Case OperatorKind.Exponent
                symbol = "^"
                Exit Select
            Case OperatorKind.False
                symbol = "false"
                Exit Select
            Case OperatorKind.GreaterThan
                symbol = ">"
                Exit Select
            Case OperatorKind.GreaterThanOrEqual
                symbol = ">="
                Exit Select
            Case OperatorKind.Implicit
                symbol = String.Empty
                Exit Select
            Case OperatorKind.Increment
                symbol = "++"
                Exit Select
            Case OperatorKind.Inequality
                symbol = "!="
                Exit Select
            Case OperatorKind.IntegerDivision
                ' IntegerDivision and Like keep their Visual Basic spellings, a backslash and the
                ' word Like.
                symbol = "\"
                Exit Select
            Case OperatorKind.LeftShift
                symbol = "<<"
                Exit Select
            Case OperatorKind.LessThan
                symbol = "<"
                Exit Select
            Case OperatorKind.LessThanOrEqual
                symbol = "<="
                Exit Select
            Case OperatorKind.Like
                symbol = "Like"
                Exit Select
            Case OperatorKind.LogicalNot
                symbol = "!"
                Exit Select
            Case OperatorKind.Modulus
                symbol = "%"
                Exit Select
            Case OperatorKind.Multiply
                symbol = "*"
                Exit Select
            Case OperatorKind.OnesComplement
                symbol = "~"
                Exit Select
            Case OperatorKind.RightShift
                symbol = ">>"
                Exit Select
            Case OperatorKind.Subtraction
                symbol = "-"
                Exit Select
            Case OperatorKind.True
                symbol = "true"
                Exit Select
            Case OperatorKind.UnaryNegation
                symbol = "-"
                Exit Select
            Case OperatorKind.UnaryPlus
                symbol = "+"
                Exit Select
            Case Else
        End Select
        Return symbol
    End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Builds the full parameter list, one parameter per line indented three spaces. Each line
    ''' holds attributes, ... for ParamArray, the linked type (array-wrapped for ParamArray), &amp;
    ''' for ByRef, and the name between $i$ and $ii$. Non-empty output ends with $EOL$, which
    ''' GetPropertySetter relies on; no parameters yields empty.
    ''' </summary>
    Private Function GetParameters() As String
        If (Me._member.GetParamCollection.Count > 0) Then
            Dim builder As New StringBuilder
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In Me._member.GetParamCollection
                ' The comma is written before the line break, so each earlier parameter's line
                ' ends with its comma.
                If Not isFirst Then
                    builder.Append(",")
                End If
                isFirst = False
                builder.Append("$EOL$")
                builder.Append("   ")
                Dim attributesText As String = Me.FormatAttributes(param.Attributes)
                If (attributesText.Length > 0) Then
                    builder.Append(attributesText)
                    ' Attribute text ends in a line-break marker, so the indentation is repeated
                    ' before the type.
                    builder.Append("   ")
                End If
                If param.IsParamArray Then
                    builder.Append("...")
                End If
                Dim typeName As String = Me.GetTypeName(param.TypeRef)
                ' ParamArray parameters get one more array<...>^ level around the type text built
                ' so far.
                If param.IsParamArray Then
                    typeName = Me.WrapInArray(typeName, "()")
                End If
                builder.Append(typeName)
                If Not param.IsByVal Then
                    builder.Append("&"c)
                End If
                builder.Append(" $i$")
                builder.Append(param.Name)
                builder.Append("$ii$")
            Next
            builder.Append("$EOL$")
            Return builder.ToString
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Type-only list used for titles and index brackets, separated by comma and space. Short names
    ''' go through ConvertVbTypeName with no links, handles or array suffixes; ParamArray adds ...
    ''' and an array wrapper, and ByRef adds &amp;.
    ''' </summary>
    Private Function GetParameterTypes() As String
        If (Me._member.GetParamCollection.Count > 0) Then
            Dim builder As New StringBuilder
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In Me._member.GetParamCollection
                If Not isFirst Then
                    builder.Append(", ")
                End If
                isFirst = False
                If param.IsParamArray Then
                    builder.Append("...")
                End If

                Dim typeName As String = ConvertVbTypeName(param.TypeRef.ShortName)
                If param.IsParamArray Then
                    typeName = WrapInArray(typeName, "()")
                End If
                builder.Append(typeName)
                If Not param.IsByVal Then
                    builder.Append("&"c)
                End If
            Next
            Return builder.ToString
        End If
        Return String.Empty
    End Function

#End Region

#Region "Fields and constants"

    ''' <summary>
    ''' Constants render as const &lt;type&gt; &lt;name&gt; = &lt;value&gt;; with the initializer
    ''' passed through FormatConstantValue. A Boolean constant Flag initialized to True gives const
    ''' bool Flag = true;, where bool is the link text. No = part is written when the initializer is
    ''' empty.
    ''' </summary>
    Private Function GetConstantSyntax() As String
        Dim builder As New StringBuilder
        Dim fieldElement As FieldDocElement = CType(Me._member, FieldDocElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        builder.Append("const ")
        builder.Append(Me.GetTypeName(fieldElement.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(fieldElement.PureName)
        If (fieldElement.InitExpression.Length <> 0) Then
            builder.Append(" = ")
            builder.Append(FormatConstantValue(fieldElement.InitExpression))
        End If
        builder.Append(";")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Fields render as &lt;type&gt; &lt;name&gt;; with static for shared fields and for fields in
    ''' modules. No initializer is shown.
    ''' </summary>
    Private Function GetFieldSyntax() As String
        Dim builder As New StringBuilder
        Dim variableElement As VariableElement = CType(Me._member, VariableElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("$EOL$")
        If variableElement.IsShared Then
            builder.Append("static ")
        ElseIf Me._member.IsModule Then
            builder.Append("static ")
        End If
        builder.Append(Me.GetTypeName(variableElement.ReturnTypeParameter.TypeRef))
        builder.Append(" ")
        builder.Append(variableElement.PureName)
        builder.Append(";")
        Return builder.ToString
    End Function

#End Region

#Region "Type declarations"

    ''' <summary>
    ''' Structures become value struct declarations. Each implemented interface is listed as public,
    ''' separated by a comma and an indented new line.
    ''' </summary>
    Private Function GetStructureSyntax() As String
        Dim builder As New StringBuilder
        Dim structureElement As StructureDocElement = CType(Me._member, StructureDocElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetGenericDeclaration)
        builder.Append(Me.GetTypeAccessModifier)
        builder.Append("value struct ")
        builder.Append(Me._member.PureName)
        If (structureElement.ImplementedInterfaces.Count > 0) Then
            builder.Append(" : ")
            Dim isFirst As Boolean = True
            For Each interfaceType As TypeReference In structureElement.ImplementedInterfaces
                If Not isFirst Then
                    builder.Append(",$EOL$   ")
                End If
                isFirst = False
                builder.Append("public ")
                builder.Append(Me.GetTypeName(interfaceType))
            Next
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Classes become ref class declarations with abstract or sealed after the name. Modules take
    ''' the short path at the end of the method.
    ''' </summary>
    Private Function GetClassSyntax() As String
        Dim builder As New StringBuilder
        Dim classElement As ClassElement = CType(Me._member, ClassElement)
        If (classElement.ElementKind <> vsCMElement.vsCMElementModule) Then
            builder.Append(Me.GetAttributes)
            builder.Append(Me.GetGenericDeclaration)
            builder.Append(Me.GetTypeAccessModifier)
            builder.Append("ref class ")
            builder.Append(Me._member.PureName)
            builder.Append(" ")
            If classElement.IsAbstract Then
                builder.Append("abstract ")
            End If
            If classElement.IsNotInheritable Then
                builder.Append("sealed ")
            End If

            ' isFirst records whether a base list has started, so interfaces after a printed base
            ' class are joined with a comma instead of opening a new colon list.
            Dim isFirst As Boolean = True
            ' Don't generate ": public System.Object" for classes.
            Dim baseTypeName As String = classElement.BaseType.FullName
            ' The comparison is exact and case-sensitive on the full name.
            If Not baseTypeName.Equals("System.Object") Then
                builder.Append(": ")
                builder.Append("public ")
                builder.Append(Me.GetTypeName(classElement.BaseType))
                isFirst = False
            End If

            If (classElement.ImplementedInterfaces.Count > 0) Then
                For Each interfaceType As TypeReference In classElement.ImplementedInterfaces
                    If isFirst Then
                        builder.Append(" : ")
                    Else
                        builder.Append(",$EOL$   ")
                    End If
                    isFirst = False
                    builder.Append("public ")
                    builder.Append(Me.GetTypeName(interfaceType))
                Next
            End If
            Return builder.ToString
        End If
        ' Modules are rendered as sealed ref classes without a generic header, base type or
        ' interfaces.
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetTypeAccessModifier)
        builder.Append("ref class sealed ")
        builder.Append(Me._member.PureName)
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Interfaces become interface class declarations. Inherited interfaces are listed as public
    ''' bases, each after the first on its own indented line.
    ''' </summary>
    Private Function GetInterfaceSyntax() As String
        Dim builder As New StringBuilder
        Dim interfaceElement As InterfaceElement = CType(Me._member, InterfaceElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetGenericDeclaration)
        builder.Append(Me.GetTypeAccessModifier)
        builder.Append("interface class ")
        builder.Append(Me._member.PureName)

        If (interfaceElement.GetInherits.Count > 0) Then
            builder.Append(" : ")
            Dim isFirst As Boolean = True
            For Each baseInterface As TypeReference In interfaceElement.GetInherits
                If Not isFirst Then
                    builder.Append(",$EOL$   ")
                End If
                isFirst = False
                builder.Append("public ")
                builder.Append(Me.GetTypeName(baseInterface))
            Next
        End If
        Return builder.ToString
    End Function

#End Region

#Region "Types and generics"

    ''' <summary>
    ''' Builds the displayed text for a type reference. A full name found as a key in the member's
    ''' TypeNameMap is printed as that full name. Otherwise the text is a link labelled with the
    ''' converted short name, whose cref is T: plus the full name. Generic arguments are rendered
    ''' recursively, ^ is appended unless ReferenceKind is False, and the array suffix is applied
    ''' last: a List(Of Integer) reference with suffix () gives array&lt; List&lt;int&gt;^ &gt;^.
    ''' </summary>
    Private Function GetTypeName(ByVal typeRef As TypeReference) As String
        Dim builder As New StringBuilder
        Dim mappedName As String = Nothing

        If (Not Me._member.TypeNameMap.TryGetValue(typeRef.FullName, mappedName)) Then
            Dim typeLink As New DocReference(Me._member.Repository)
            typeLink.Label = ConvertVbTypeName(typeRef.ShortName)
            typeLink.CrefName = "T:" + typeRef.FullName
            builder.Append(Me._converter.ConvertItem(typeLink))
        Else
            builder.Append(typeRef.FullName)
        End If

        If typeRef.IsGeneric Then
            builder.Append("<")

            Dim isFirst As Boolean = True
            For Each typeArgument As TypeReference In typeRef.TypeArguments
                If Not isFirst Then
                    builder.Append(", ")
                End If
                isFirst = False
                builder.Append(Me.GetTypeName(typeArgument))
            Next
            builder.Append(">")
        End If

        ' TriState UseDefault also gets a handle, so only a reference kind known to be False is
        ' shown without ^.
        If (typeRef.ReferenceKind <> TriState.[False]) Then
            builder.Append("^"c)
        End If

        Return Me.WrapInArray(builder.ToString, typeRef.ArraySuffix)
    End Function

    ''' <summary>
    ''' Converts a Visual Basic array suffix into nested array&lt; ... &gt;^ wrappers. The first
    ''' parenthesized group sets the outer rank, and the rest of the suffix is wrapped recursively
    ''' inside, so int with (,)() becomes array&lt; array&lt; int &gt;^, 2 &gt;^. An empty or
    ''' whitespace suffix returns the type unchanged, and any exception returns the unwrapped type.
    ''' </summary>
    Private Function WrapInArray(ByVal typeName As String, ByVal arraySuffix As String) As String
        Try
            arraySuffix = arraySuffix.Trim
            If (arraySuffix.Length = 0) Then
                Return typeName
            End If
            Dim builder As New StringBuilder("array< ")
            Dim closeIndex As Integer = arraySuffix.IndexOf(")"c)
            Dim firstGroup As String = arraySuffix.Substring(0, (closeIndex + 1))

            Dim innerSuffix As String
            If ((closeIndex <> -1) And (closeIndex < (arraySuffix.Length - 1))) Then
                innerSuffix = arraySuffix.Substring((closeIndex + 1))
            Else
                innerSuffix = String.Empty
            End If
            ' Rank is the comma count plus one: (,,) has length 4 and length 2 without commas,
            ' giving 2 + 1 = 3. Rank 1 is left implicit.
            Dim rank As Integer = firstGroup.Length
            rank -= firstGroup.Replace(",", "").Length
            rank += 1
            builder.Append(Me.WrapInArray(typeName, innerSuffix))
            If (rank > 1) Then
                builder.Append(", ")
                builder.Append(rank.ToString)
            End If
            builder.Append(" >^")
            Return builder.ToString
        Catch ex As Exception
            Return typeName
        End Try
    End Function

    ''' <summary>
    ''' Full generic header for declarations: generic&lt;typename ...&gt; followed by any where
    ''' clauses and a closing line-break marker. It is empty when the member has no type parameters.
    ''' </summary>
    Private Function GetGenericDeclaration() As String
        If Not Me._member.GetTypeParamCollection.Count > 0 Then
            Return String.Empty
        End If
        Return (Me.GetGenericParameters & Me.GetGenericConstraints & "$EOL$")
    End Function

    ''' <summary>
    ''' Each constrained type parameter gets its own line, so T with Class and New constraints gives
    ''' where T : ref class, gcnew(). Structure maps to value class, and any other constraint to its
    ''' linked type name. Unconstrained parameters add nothing.
    ''' </summary>
    Private Function GetGenericConstraints() As String
        If (Me._member.GetTypeParamCollection.Count > 0) Then
            Dim builder As New StringBuilder
            For Each typeParam As ITypeParameter In Me._member.GetTypeParamCollection
                If (typeParam.Constraints.Count > 0) Then
                    builder.Append("$EOL$")
                    builder.Append("where ")
                    builder.Append(typeParam.Name)
                    builder.Append(" : ")
                    Dim isFirst As Boolean = True
                    For Each constraint As ParamInfo In typeParam.Constraints
                        If Not isFirst Then
                            builder.Append(", ")
                        End If
                        isFirst = False
                        Dim constraintName As String = constraint.Name
                        If (constraintName = "Class") Then
                            builder.Append("ref class")
                        ElseIf (constraintName = "Structure") Then
                            builder.Append("value class")
                        ElseIf (constraintName = "New") Then
                            builder.Append("gcnew()")
                        Else
                            builder.Append(Me.GetTypeName(constraint.TypeRef))
                        End If
                    Next
                End If
            Next
            Return builder.ToString
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Gated on IsGeneric rather than on the type parameter count that GetGenericDeclaration
    ''' checks. It produces text such as generic&lt;typename TKey, typename TValue&gt;, with no line
    ''' break.
    ''' </summary>
    Private Function GetGenericParameters() As String
        If Me._member.IsGeneric Then
            Dim isFirst As Boolean = True
            Dim builder As New StringBuilder("generic<")
            For Each typeParam As ITypeParameter In Me._member.GetTypeParamCollection
                If Not isFirst Then
                    builder.Append(", ")
                End If
                isFirst = False
                builder.Append("typename ")
                builder.Append(typeParam.Name)
            Next
            builder.Append(">")
            Return builder.ToString
        End If
        Return String.Empty
    End Function

#End Region

End Class
