' Builds the Visual Basic declaration line and the short title for one documented code member, as
' marked-up text rather than plain source. GetDeclaration and GetTitleText test the member's
' runtime type and hand off to one builder per kind; the builders share helpers for modifiers,
' attributes, parameter lists, generic type parameters and type links. Type names become
' DocReference items with a "T:" cref, and the repository's text converter renders them. The
' output carries marker tokens such as $EOL$, $i$/$ii$ and $TEXT-SEE$, and literal dollar signs
' from user text are doubled. HelpSettings.AutoRefresh is switched off while a builder runs and is
' put back afterwards.
Imports System.Text

''' <summary>
''' Each instance writes text for the single member given to its constructor, and every builder
''' reads that member through _member.
''' </summary>
Friend Class VbDeclarationWriter
    Implements ITextSource

    ''' <summary>
    ''' Caches the project settings and the text converter from the member, so the builders do not
    ''' have to walk back through the member on every call.
    ''' </summary>
    Public Sub New(ByVal codeMember As CodeMember2)
        Me._member = codeMember
        Me._settings = codeMember.ProjectSettings
        Me._converter = Me._member.Repository.TextConverter
    End Sub

#Region "Private variables"
    ''' <summary>
    ''' Member being described. Builders cast it to the concrete kind that GetDeclaration or
    ''' GetTitleText has already matched, so calling a builder for another kind would fail that
    ''' cast.
    ''' </summary>
    Private ReadOnly _member As CodeMember2
    ''' <summary>
    ''' Project profile that decides whether attributes are written at all and which access levels
    ''' count as documented for accessors.
    ''' </summary>
    Private ReadOnly _settings As Settings.ProjectProfile
    ''' <summary>
    ''' Turns DocReference items into linked text, for type names, implemented members and accessor
    ''' links.
    ''' </summary>
    Private ReadOnly _converter As ITextConverter
#End Region

    ''' <summary>
    ''' Maps both CLR short names and C# keywords to Visual Basic type names, e.g. "Int32" or "int"
    ''' becomes "Integer" and "DateTime" becomes "Date". Any unlisted name, such as "Guid", comes
    ''' back unchanged.
    ''' </summary>
    Friend Shared Function MapToVbTypeName(ByVal typeName As String) As String

        Dim text As String = String.Empty
        Select Case typeName

            Case "Int32", "int"
                text = "Integer"

            Case "Int16", "short"
                text = "Short"

            Case "Int64", "long"
                text = "Long"

            Case "decimal"
                text = "Decimal"

            Case "string"
                text = "String"

            Case "byte"
                text = "Byte"

            Case "char"
                text = "Char"

            Case "double"
                text = "Double"

            Case "DateTime"
                text = "Date"

            Case "bool"
                text = "Boolean"

            Case "float"
                text = "Single"

            Case "object"
                text = "Object"

            Case Else
                text = typeName

        End Select

        Return text
    End Function

    ''' <summary>
    ''' Doubles each "$", so "a$b" becomes "a$$b" and user text cannot be read as one of the $...$
    ''' markers the other builders insert.
    ''' </summary>
    Friend Shared Function EscapeDollarSigns(ByVal text As String) As String
        Return text.Replace("$", "$$")
    End Function

#Region "Private helper methods"

    ''' <summary>
    ''' Interface members get no access keyword at all. If ParentKind throws, the error is swallowed
    ''' and the member's own Accessibility is used instead.
    ''' </summary>
    Private Function GetAccessModifier() As String
        Try
            If Me._member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch
            ' Do not need to react on exception.
        End Try

        ' A space is kept after each keyword so callers can join modifiers directly. Access values
        ' not listed here give an empty string.
        Select Case Me._member.Accessibility
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                Return "Public "
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                Return "Private "
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                Return "Friend "
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                Return "Protected "
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                Return "Protected Friend "
            Case Else
                Return String.Empty
        End Select

    End Function

    ''' <summary>
    ''' Same mapping as GetAccessModifier, but for an accessor's own access level, which is passed
    ''' in rather than taken from the member.
    ''' </summary>
    Private Function GetAccessorModifier(ByVal access As EnvDTE.vsCMAccess) As String
        Try
            If Me._member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch
            ' Do not need to react on exception.
        End Try

        Select Case access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                Return "Public "
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                Return "Private "
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                Return "Friend "
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                Return "Protected "
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                Return "Protected Friend "
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Writes only the untargeted attributes of the member itself. Return-targeted ones are left to
    ''' the builders that put them after " As ".
    ''' </summary>
    Private Function GetAttributesText() As String
        Return Me.FormatAttributes(Me._member.Attributes, String.Empty)
    End Function

    ''' <summary>
    ''' Keeps only attributes whose Target equals target ("" or "return") and drops the "Attribute"
    ''' suffix: "ObsoleteAttribute" (17 chars) minus 9 gives "&lt;Obsolete(value)&gt; _$EOL$". A
    ''' null or empty list, or the removeAttributes setting, gives "". Any exception drops the whole
    ''' attribute block, not just one attribute.
    ''' </summary>
    Private Function FormatAttributes(ByVal attributes As List(Of AttributeInfo), ByVal target As String) As String
        If attributes IsNot Nothing Then
            If Not attributes.Count = 0 AndAlso Not Me._settings.removeAttributes Then
                Try
                    Dim builder As New StringBuilder()
                    For Each attribute As AttributeInfo In attributes
                        If attribute.Target <> target Then
                            Continue For
                        End If
                        Dim text As String = attribute.Name
                        If text.EndsWith("Attribute") Then
                            text = text.Substring(0, text.Length - 9)
                        End If
                        builder.Append("<")
                        builder.Append(text)
                        builder.Append("(")
                        ' Attribute arguments are user text, so their dollar signs are doubled.
                        builder.Append(attribute.Value.Replace("$", "$$"))
                        builder.Append(")> _")
                        builder.Append("$EOL$")
                    Next

                    Return builder.ToString()
                Catch
                    Return String.Empty
                End Try
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns extension attribute if necessary.
    ''' </summary>
    Private Function GetExtensionAttribute() As String
        ' Adds "<Extension()>" only when the member does not already carry ExtensionAttribute,
        ' which GetAttributesText would have written. This avoids printing it twice. It is
        ' suppressed when removeAttributes is set.
        Try
            Dim builder As New StringBuilder()
            If Not Me._settings.removeAttributes Then
                If Me._member.FindAttribute("System.Runtime.CompilerServices.ExtensionAttribute") Is Nothing Then
                    builder.Append("<Extension()> _")
                    builder.Append("$EOL$")
                End If
            End If
            Return builder.ToString()
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unlike FormatAttributes, this writes every attribute whatever its target. It keeps the full
    ''' name including any "Attribute" suffix, does not double dollar signs, ends each line with a
    ''' real CRLF instead of $EOL$, and ignores removeAttributes.
    ''' </summary>
    Friend Function RawAttributeText() As String
        Try
            Dim builder As New StringBuilder()
            For Each attribute As AttributeInfo In Me._member.Attributes
                builder.Append("<")
                builder.Append(attribute.Name)
                builder.Append("(")

                builder.Append(attribute.Value)
                builder.Append(")> _")
                builder.Append(vbCrLf)
            Next
            Return builder.ToString()
        Catch
            Return String.Empty
        End Try
    End Function

    Private Function GetShadowsModifier() As String
        If Me._member.IsShadows Then ' Shadows
            Return "Shadows "
        End If
        Return String.Empty
    End Function

#End Region

#Region "ITextSource members"

    ''' <summary>
    ''' The first TypeOf case that matches wins, so the order decides the result. For example,
    ''' operator kinds are tested before MethodMember so they are not written as plain methods.
    ''' Enums, namespaces and unmatched kinds produce an empty string.
    ''' </summary>
    Friend Function GetDeclaration() As String Implements ITextSource.GetDeclaration
        Dim fullNameString As String = String.Empty

        ' The setting is restored before returning, so the caller sees the value it had before the
        ' call.
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False

        Select Case True

            Case TypeOf Me._member Is OperatorMember
                fullNameString = Me.OperatorDeclaration()

            Case TypeOf Me._member Is OperatorMethod
                fullNameString = Me.OperatorDeclaration()

            Case TypeOf Me._member Is MethodMember
                fullNameString = Me.MethodDeclaration()

            Case TypeOf Me._member Is PropertyElement
                fullNameString = Me.AccessorLinksDeclaration()

            Case TypeOf Me._member Is PropertyDocumenter
                fullNameString = Me.PropertyDeclaration()

            Case TypeOf Me._member Is EventMember
                fullNameString = Me.EventDeclaration()

            Case TypeOf Me._member Is DelegateMember
                fullNameString = Me.DelegateDeclaration()

            Case TypeOf Me._member Is MethodDocumentation
                fullNameString = Me.DeclareDeclaration()

            Case TypeOf Me._member Is FieldDocElement
                fullNameString = Me.ConstantDeclaration()

            Case TypeOf Me._member Is VariableElement
                fullNameString = Me.VariableDeclaration()

            Case TypeOf Me._member Is EnumDocElement
                fullNameString = String.Empty

            Case TypeOf Me._member Is StructureDocElement
                fullNameString = Me.StructureDeclaration()

            Case TypeOf Me._member Is ClassElement
                fullNameString = Me.ClassDeclaration()

            Case TypeOf Me._member Is InterfaceElement
                fullNameString = Me.InterfaceDeclaration()

            Case TypeOf Me._member Is NamespaceDocElement
                fullNameString = String.Empty

        End Select

        HelpSettings.AutoRefresh = savedAutoRefresh

        Return fullNameString

    End Function

    ''' <summary>
    ''' Only operators, methods, properties, events and Declare members get a title. All other kinds
    ''' return an empty string.
    ''' </summary>
    Friend Function GetTitleText() As String Implements ITextSource.GetTitleText
        Dim nameString As String = String.Empty
        ' Saved, switched off and restored around the builders, as in GetDeclaration.
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Select Case True

            Case TypeOf Me._member Is OperatorMember
                nameString = Me.OperatorTitle()
            Case TypeOf Me._member Is OperatorMethod
                nameString = Me.OperatorTitle()
            Case TypeOf Me._member Is MethodMember
                nameString = Me.MethodTitle()
            Case TypeOf Me._member Is PropertyDocumenter
                nameString = Me.PropertyTitle()
            Case TypeOf Me._member Is EventMember
                nameString = Me.EventTitle()
            Case TypeOf Me._member Is MethodDocumentation
                nameString = Me.DeclareTitle()
            Case Else
                nameString = String.Empty
        End Select
        HelpSettings.AutoRefresh = savedAutoRefresh
        Return nameString
    End Function

#End Region

#Region "Declaration builders"

    ''' <summary>
    ''' Writes e.g. "Public Declare Auto Function Name Lib "lib" Alias "x" (...) As Type". Any
    ''' charset value other than Ansi or Unicode is written as Auto.
    ''' </summary>
    Private Function DeclareDeclaration() As String
        Dim builder As New StringBuilder()
        Dim declareItem As MethodDocumentation = CType(Me._member, MethodDocumentation)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier())
        builder.Append("Declare ")
        Select Case declareItem.TextConversion
            Case MethodDocumentation.TextConversionMode.Ansi
                builder.Append("Ansi ")
                Exit Select
            Case MethodDocumentation.TextConversionMode.Unicode
                builder.Append("Unicode ")
                Exit Select
            Case Else
                builder.Append("Auto ")
                Exit Select
        End Select
        If Not declareItem.IsSubprocedure Then
            builder.Append("Function ")
        Else
            builder.Append("Sub ")
        End If
        builder.Append(declareItem.PureName)
        builder.Append(" Lib """)
        builder.Append(declareItem.Library)
        builder.Append(""" ")
        ' The Alias clause is written only when an alias string is present. An empty alias omits
        ' it.
        If declareItem.Alias.Length > 0 Then
            builder.Append("Alias """)
            builder.Append(declareItem.Alias)
            builder.Append(""" ")
        End If
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        If Not declareItem.IsSubprocedure Then
            builder.Append(" As ")
            ' Builds the return-type link inline instead of through TypeLink. Because of that,
            ' neither TypeNameMap nor generic type arguments are applied to a Declare's return
            ' type.
            Dim reference As New DocReference(Me._member.Repository)
            reference.Label = VbDeclarationWriter.MapToVbTypeName(declareItem.ReturnTypeParameter.TypeRef.ShortName)
            reference.CrefName = ("T:" + declareItem.ReturnTypeParameter.TypeRef.FullName)
            builder.Append(Me._converter.ConvertItem(reference))
            builder.Append(declareItem.ReturnTypeParameter.TypeRef.ArraySuffix)
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' The title is the name, any "(Of ...)" list and the parameter types in parentheses, with no
    ''' modifiers.
    ''' </summary>
    Private Function DeclareTitle() As String
        Dim builder As New StringBuilder()
        Dim declareItem As MethodDocumentation = CType(Me._member, MethodDocumentation)
        builder.Append(declareItem.PureName)
        builder.Append(Me.TypeParametersList())
        builder.Append("(")
        builder.Append(Me.ParameterTypesList())
        builder.Append(")")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' A delegate that returns void is written as a "Delegate Sub" with no " As " clause.
    ''' Otherwise, return-targeted attributes come right after " As " and before the return type.
    ''' </summary>
    Private Function DelegateDeclaration() As String
        Dim builder As New StringBuilder()
        Dim delegateItem As DelegateMember = CType(Me._member, DelegateMember)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier())
        builder.Append("Delegate ")
        If delegateItem.ReturnsVoid Then
            builder.Append("Sub ")
        Else
            builder.Append("Function ")
        End If
        builder.Append(delegateItem.PureName)
        builder.Append(Me.TypeParametersDeclaration())
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        If Not delegateItem.ReturnsVoid Then
            builder.Append(" As ")
            builder.Append(Me.FormatAttributes(delegateItem.Attributes, "return"))
            builder.Append(Me.TypeLink(delegateItem.ReturnTypeParameter.TypeRef))
            builder.Append(delegateItem.ReturnTypeParameter.TypeRef.ArraySuffix)
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' The " As type" clause is added only when the event is not marked IsVisualBasic. An event
    ''' declared with a parameter list keeps only the parentheses.
    ''' </summary>
    Private Function EventDeclaration() As String
        Dim builder As New StringBuilder()
        Dim evt As EventMember = CType(Me._member, EventMember)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier())
        builder.Append("Event ")
        builder.Append(evt.PureName)
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        If Not evt.IsVisualBasic Then
            builder.Append(" As ")
            builder.Append(Me.TypeLink(evt.ReturnTypeParameter.TypeRef))
        End If
        ' Implemented members are listed one per continued line by EventImplementsList.
        If evt.GetImplements().Count > 0 Then
            builder.Append(" Implements ")
            builder.Append(Me.EventImplementsList(evt))
        End If
        Return builder.ToString()
    End Function

    Private Function EventTitle() As String
        Dim builder As New StringBuilder()
        Dim evt As EventMember = CType(Me._member, EventMember)
        builder.Append(evt.PureName)
        builder.Append("(")
        builder.Append(Me.ParameterTypesList())
        builder.Append(")")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Modifier order is Default, access, ReadOnly/WriteOnly, Overloads, NotOverridable, one of
    ''' MustOverride/Overrides/Overridable, Shared, Shadows. A property with a getter but no setter
    ''' is ReadOnly, and one without a getter is WriteOnly.
    ''' </summary>
    Private Function PropertyDeclaration() As String
        Dim builder As New StringBuilder()
        Dim prop As PropertyDocumenter = CType(Me._member, PropertyDocumenter)
        builder.Append(Me.GetAttributesText())
        If prop.IsDefault Then
            builder.Append("Default ")
        End If
        builder.Append(Me.GetAccessModifier())
        If prop.HasGetter Then
            If Not prop.HasSetter Then
                builder.Append("ReadOnly ")
            End If
        Else
            builder.Append("WriteOnly ")
        End If
        If prop.IsOverloads Then
            builder.Append("Overloads ")
        End If
        If prop.IsNotOverridable Then
            builder.Append("NotOverridable ")
        End If
        ' MustOverride takes precedence over Overrides, which takes precedence over Overridable,
        ' so at most one of the three is written.
        If prop.IsMustOverride Then
            builder.Append("MustOverride ")
        ElseIf prop.IsOverrides Then
            builder.Append("Overrides ")
        ElseIf prop.IsOverridable Then
            builder.Append("Overridable ")
        End If
        If prop.IsShared Then
            builder.Append("Shared ")
        End If
        builder.Append(Me.GetShadowsModifier())
        builder.Append("Property ")
        builder.Append(prop.PureName)
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        builder.Append(" As ")
        builder.Append(Me.FormatAttributes(prop.Attributes, "return"))
        builder.Append(Me.TypeLink(prop.ReturnTypeParameter.TypeRef))
        builder.Append(prop.ReturnTypeParameter.TypeRef.ArraySuffix)
        If prop.GetImplements().Count > 0 Then
            builder.Append(" Implements ")
            builder.Append(Me.PropertyImplementsList(prop))
        End If
        ' Accessor lines are written only when both accessors exist and at least one has access
        ' different from the property's. A property whose accessors share its access ends after
        ' the Implements clause.
        If prop.HasGetter AndAlso prop.HasSetter AndAlso ((prop.GetterAccess <> prop.Accessibility) Or (prop.SetterAccess <> prop.Accessibility)) Then
            builder.Append("$EOL$    ")
            Dim getSettings As String = Me.GetterDeclaration(prop)
            Dim setSettings As String = Me.SetterDeclaration(prop)
            builder.Append(getSettings)
            ' If the getter line was suppressed as undocumented, the extra line break is skipped
            ' too, so no blank line is left before the setter.
            If getSettings.Length > 0 Then
                builder.Append("$EOL$    ")
            End If
            builder.Append(setSettings)
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' A getter with the same access as the property is written as a bare "Get". One with different
    ''' access is prefixed with its own modifier, or hidden entirely when that access level is not
    ''' documented, unless the member belongs to an interface.
    ''' </summary>
    Private Function GetterDeclaration(ByVal prop As PropertyDocumenter) As String
        If prop.HasGetter Then
            Dim builder As New StringBuilder()
            ' The empty branch is deliberate: matching access needs no modifier.
            If prop.GetterAccess = prop.Accessibility Then
            Else
                Dim isInterfaceMember As Boolean = False
                Try
                    If Me._member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterfaceMember = True
                    End If
                Catch
                    ' Do not need to react on exception.
                End Try

                If Not isInterfaceMember AndAlso Not Me.IsAccessDocumented(prop.GetterAccess) Then
                    Return String.Empty
                End If

                builder.Append(Me.GetAccessorModifier(prop.GetterAccess))
            End If
            builder.Append("Get")
            Return builder.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Follows the same rules as GetterDeclaration, then spells out the setter's value parameter
    ''' with the property type, e.g. "Private Set(ByVal Value As Integer)".
    ''' </summary>
    Private Function SetterDeclaration(ByVal prop As PropertyDocumenter) As String
        If prop.HasSetter Then
            Dim builder As New StringBuilder()
            If prop.SetterAccess = prop.Accessibility Then
            Else
                Dim isInterfaceMember As Boolean = False
                Try
                    If Me._member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterfaceMember = True
                    End If
                Catch
                    ' Do not need to react on exception.
                End Try

                If Not isInterfaceMember AndAlso Not Me.IsAccessDocumented(prop.SetterAccess) Then
                    Return String.Empty
                End If

                builder.Append(Me.GetAccessorModifier(prop.SetterAccess))
            End If
            builder.Append("Set(ByVal Value As ")
            builder.Append(Me.FormatAttributes(prop.Attributes, "return"))
            builder.Append(Me.TypeLink(prop.ReturnTypeParameter.TypeRef))
            builder.Append(prop.ReturnTypeParameter.TypeRef.ArraySuffix)
            builder.Append(")")
            Return builder.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Writes "$TEXT-SEE$ " followed by links to the dependency property's get and set accessors,
    ''' each labelled with the accessor's name. The links are separated by ", " only when both
    ''' exist.
    ''' </summary>
    Private Function AccessorLinksDeclaration() As String
        Dim builder As New StringBuilder()
        Dim prop As PropertyElement = CType(Me._member, PropertyElement)
        builder.Append("$TEXT-SEE$ ")
        If prop.HasGetter Then
            Dim getterLink As New DocReference(prop.DependencyProperty.GetAccessor, Me._member)
            getterLink.Label = prop.DependencyProperty.GetAccessor.PureName
            builder.Append(Me._converter.ConvertItem(getterLink))
        End If
        If prop.HasSetter Then
            If prop.HasGetter Then
                builder.Append(", ")
            End If
            Dim setterLink As New DocReference(prop.DependencyProperty.SetAccessor, Me._member)
            setterLink.Label = prop.DependencyProperty.SetAccessor.PureName
            builder.Append(Me._converter.ConvertItem(setterLink))
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Maps an access level to the matching com* flag in the project profile. Unknown access levels
    ''' count as not documented.
    ''' </summary>
    Private Function IsAccessDocumented(ByVal access As EnvDTE.vsCMAccess) As Boolean
        Select Case access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                If Not Me._settings.comPublic Then
                    Return False
                End If
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                If Not Me._settings.comPrivate Then
                    Return False
                End If
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                If Not Me._settings.comFriend Then
                    Return False
                End If
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                If Not Me._settings.comProtected Then
                    Return False
                End If
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                If Not Me._settings.comProtectedFriend Then
                    Return False
                End If
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Property titles list parameter types the same way method titles do, so an indexed property
    ''' shows e.g. "Item(Integer)".
    ''' </summary>
    Private Function PropertyTitle() As String
        Dim builder As New StringBuilder()
        Dim prop As PropertyDocumenter = CType(Me._member, PropertyDocumenter)
        builder.Append(prop.PureName)
        builder.Append("(")
        builder.Append(Me.ParameterTypesList())
        builder.Append(")")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Shares the modifier order used by PropertyDeclaration. The Extension attribute is added
    ''' after the ordinary attributes and before the access keyword.
    ''' </summary>
    Private Function MethodDeclaration() As String
        Dim builder As New StringBuilder()
        Dim method As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetAttributesText())
        If method.IsExtensionMethod Then
            ' Extension method
            builder.Append(Me.GetExtensionAttribute())
        End If
        builder.Append(Me.GetAccessModifier())
        If method.IsOverloaded Then
            ' Overloads
            builder.Append("Overloads ")
        End If
        If method.IsNotOverridable Then
            builder.Append("NotOverridable ")
        End If
        If method.IsMustOverride Then
            builder.Append("MustOverride ")
        ElseIf method.IsOverrides Then
            builder.Append("Overrides ")
        ElseIf method.IsOverridable Then
            builder.Append("Overridable ")
        End If
        If method.IsShared Then
            builder.Append("Shared ")
        End If
        builder.Append(Me.GetShadowsModifier())
        If method.ReturnsVoid Then
            builder.Append("Sub ")
        Else
            builder.Append("Function ")
        End If
        ' Constructors are always written as "New", whatever PureName holds.
        If method.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            builder.Append("New")
        Else
            builder.Append(method.PureName)
        End If
        builder.Append(Me.TypeParametersDeclaration())
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        If Not method.ReturnsVoid Then
            builder.Append(" As ")
            builder.Append(Me.FormatAttributes(method.Attributes, "return"))
            builder.Append(Me.TypeLink(method.ReturnTypeParameter.TypeRef))
            builder.Append(method.ReturnTypeParameter.TypeRef.ArraySuffix)
        End If
        ' The Implements list comes before Handles, matching the clause order Visual Basic
        ' requires.
        If method.GetImplements().Count > 0 Then
            builder.Append(" Implements ")
            builder.Append(Me.MethodImplementsList(method))
        End If
        ' A Handles clause is considered only for members of kind vsCMFunctionSub.
        If method.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionSub Then
            If method.GetHandledEvents().Count > 0 Then
                builder.Append(" Handles ")
                builder.Append(Me.HandlesList(method))
            End If
        End If
        Return builder.ToString()

    End Function

    ''' <summary>
    ''' Uses the same constructor rule as MethodDeclaration, so a constructor's title is "New(...)".
    ''' </summary>
    Private Function MethodTitle() As String
        Dim builder As New StringBuilder()
        Dim method As MethodMember = CType(Me._member, MethodMember)
        If method.FunctionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            builder.Append("New")
        Else
            builder.Append(method.PureName)
        End If
        builder.Append(Me.TypeParametersList())
        builder.Append("(")
        builder.Append(Me.ParameterTypesList())
        builder.Append(")")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Widening and Narrowing conversions get their keyword before "Operator". OperatorSymbol then
    ''' writes "CType" for both, e.g. "Public Shared Widening Operator CType(...) As T".
    ''' </summary>
    Private Function OperatorDeclaration() As String
        Dim builder As New StringBuilder()
        Dim method As MethodMember = CType(Me._member, MethodMember)
        builder.Append(Me.GetAttributesText())
        If method.IsExtensionMethod Then
            ' Extension method
            builder.Append(Me.GetExtensionAttribute())
        End If
        builder.Append(Me.GetAccessModifier())
        If method.IsShared Then
            builder.Append("Shared ")
        End If
        builder.Append(Me.GetShadowsModifier()) ' Shadows
        ' The operator kind comes from OperatorName or Kind, depending on which of the two
        ' operator classes the member is.
        Dim kind As OperatorKind
        If TypeOf method Is OperatorMember Then
            kind = CType(method, OperatorMember).OperatorName
        ElseIf TypeOf method Is OperatorMethod Then
            kind = CType(method, OperatorMethod).Kind
        End If
        Select Case kind
            Case OperatorKind.Widening
                builder.Append("Widening ")
            Case OperatorKind.Narrowing
                builder.Append("Narrowing ")
        End Select
        builder.Append("Operator ")
        builder.Append(Me.OperatorSymbol(kind))
        builder.Append(Me.TypeParametersDeclaration())
        builder.Append("(")
        builder.Append(Me.ParametersDeclaration())
        builder.Append(")")
        ' The " As " clause is written only when a return type parameter is present.
        If method.ReturnTypeParameter IsNot Nothing Then
            builder.Append(" As ")
            builder.Append(Me.FormatAttributes(method.Attributes, "return"))
            builder.Append(Me.TypeLink(method.ReturnTypeParameter.TypeRef))
            builder.Append(method.ReturnTypeParameter.TypeRef.ArraySuffix)
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Uses the member's full Name instead of PureName, and adds no parameter list.
    ''' </summary>
    Private Function OperatorTitle() As String
        Dim builder As New StringBuilder()
        Dim method As MethodMember = CType(Me._member, MethodMember)
        builder.Append(method.Name)
        Return builder.ToString()
    End Function

#Region "Operator and list helpers"

    ''' <summary>
    ''' Maps each operator kind to the symbol or keyword written after "Operator". Unlisted kinds
    ''' return Nothing, which StringBuilder.Append treats as empty text.
    ''' </summary>
    Private Function OperatorSymbol(ByVal kind As OperatorKind) As String

        Select Case kind
            Case OperatorKind.Add
                Return "+"
            Case OperatorKind.And
                Return "And"
            Case OperatorKind.Or
                Return "Or"
            Case OperatorKind.Concatenate
                Return "&"
            Case OperatorKind.Decrement
                Return "--"
            Case OperatorKind.Divide
                Return "/"
            Case OperatorKind.Equal
                Return "="
            Case OperatorKind.Xor
                Return "Xor"
            Case OperatorKind.Narrowing
                Return "CType"
            Case OperatorKind.Exponent
                Return "^"
            Case OperatorKind.IsFalse
                Return "IsFalse"
            Case OperatorKind.IsGreater
                Return ">"
            Case OperatorKind.IsGreaterEqual
                Return ">="
            Case OperatorKind.Widening
                Return "CType"
            Case OperatorKind.Increment
                Return "++"
            Case OperatorKind.InEquality
                Return "<>"
            Case OperatorKind.IntegerDivide
                Return "\"
            Case OperatorKind.LeftShift
                Return "<<"
            Case OperatorKind.IsLess
                Return "<"
            Case OperatorKind.IsLessEqual
                Return "<="
            Case OperatorKind.Like
                Return "Like"
            Case OperatorKind.Not
                Return "Not"
            Case OperatorKind.Modulus
                Return "Mod"
            Case OperatorKind.Multiply
                Return "*"
            Case OperatorKind.OnesComplement
                Return "~"
            Case OperatorKind.RightShift
                Return ">>"
            Case OperatorKind.Subtract
                Return "-"
            Case OperatorKind.IsTrue
                Return "IsTrue"
            Case OperatorKind.UnaryMinus
                Return "-"
            Case OperatorKind.UnaryPlus
                Return "+"

            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Each handled event goes on its own continued line, e.g. " _$EOL$   A, _$EOL$   B", with the
    ''' comma placed before the next continuation.
    ''' </summary>
    Private Function HandlesList(ByVal method As MethodMember) As String
        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each handledEvent As String In method.GetHandledEvents()
            If Not isFirst Then builder.Append(",")
            isFirst = False
            builder.Append(" _")
            builder.Append("$EOL$")
            builder.Append("   ")
            builder.Append(handledEvent)
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Trims each label to its last two dotted parts and turns generic brackets into Visual Basic
    ''' syntax. "System.IDisposable.Dispose" gives 18 and then 6 as dot positions, so
    ''' "IDisposable.Dispose". "IFoo&lt;T&gt;.Bar" becomes "IFoo(Of T).Bar". A label with a single
    ''' dot finds no second dot and stays whole.
    ''' </summary>
    Private Function MethodImplementsList(ByVal method As MethodMember) As String
        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each reference As DocReference In method.GetImplements()
            If Not isFirst Then
                builder.Append(",")
            End If
            isFirst = False
            builder.Append(" _")
            builder.Append("$EOL$")
            builder.Append("   ")
            Dim startPosition As Integer = reference.Label.LastIndexOf("."c)
            If startPosition >= 0 Then
                startPosition = reference.Label.LastIndexOf("."c, startPosition - 1)
            End If
            If startPosition >= 0 Then
                reference.Label = reference.Label.Substring(startPosition + 1)
            End If
            ' Changes the Label of the DocReference objects returned by GetImplements, so any
            ' later reader of those references sees the trimmed label.
            reference.Label = reference.Label.Replace("<", "(Of ")
            reference.Label = reference.Label.Replace(">", ")")
            builder.Append(Me._converter.ConvertItem(reference))
        Next reference
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Applies the same label trimming and generic rewrite as MethodImplementsList, but to the
    ''' property's implemented members.
    ''' </summary>
    Private Function PropertyImplementsList(ByVal prop As PropertyDocumenter) As String
        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each reference As DocReference In prop.GetImplements()
            If Not isFirst Then
                builder.Append(",")
            End If
            isFirst = False
            builder.Append(" _")
            builder.Append("$EOL$")
            builder.Append("   ")
            Dim startPosition As Integer = reference.Label.LastIndexOf("."c)
            If startPosition >= 0 Then
                startPosition = reference.Label.LastIndexOf("."c, startPosition - 1)
            End If
            If startPosition >= 0 Then
                reference.Label = reference.Label.Substring(startPosition + 1)
            End If
            reference.Label = reference.Label.Replace("<", "(Of ")
            reference.Label = reference.Label.Replace(">", ")")
            builder.Append(Me._converter.ConvertItem(reference))
        Next reference
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Applies the same label trimming and generic rewrite as MethodImplementsList, but to the
    ''' event's implemented members.
    ''' </summary>
    Private Function EventImplementsList(ByVal evt As EventMember) As String
        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each reference As DocReference In evt.GetImplements()
            If Not isFirst Then
                builder.Append(",")
            End If
            isFirst = False
            builder.Append(" _")
            builder.Append("$EOL$")
            builder.Append("   ")
            Dim startPosition As Integer = reference.Label.LastIndexOf("."c)
            If startPosition >= 0 Then
                startPosition = reference.Label.LastIndexOf("."c, startPosition - 1)
            End If
            If startPosition >= 0 Then
                reference.Label = reference.Label.Substring(startPosition + 1)
            End If
            reference.Label = reference.Label.Replace("<", "(Of ")
            reference.Label = reference.Label.Replace(">", ")")
            builder.Append(Me._converter.ConvertItem(reference))
        Next reference
        Return builder.ToString()
    End Function

#End Region

    ''' <summary>
    ''' Puts each parameter on its own continued line, and adds a final " _$EOL$" so the closing
    ''' parenthesis starts a new line. A member with no parameters gives "" and therefore "()".
    ''' </summary>
    Private Function ParametersDeclaration() As String
        If Me._member.GetParamCollection().Count <= 0 Then
            Return String.Empty
        End If

        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each param As ParamInfo In Me._member.GetParamCollection()
            If Not isFirst Then
                builder.Append(",")
            End If
            isFirst = False
            builder.Append(" _")
            builder.Append("$EOL$")
            builder.Append("   ")
            ' Parameter attributes go on a line of their own. The extra indent lines the parameter
            ' up under them.
            Dim attributesText As String = Me.FormatAttributes(param.Attributes, String.Empty)
            If attributesText.Length > 0 Then
                builder.Append(attributesText)
                builder.Append("   ")
            End If
            ' ParamArray parameters never get "Optional" or a default value, even when marked
            ' optional. Their type is written with "()" in place of the array suffix.
            If param.IsOptional And Not param.IsParamArray Then
                builder.Append("Optional ")
            End If
            If param.IsByVal Then
                builder.Append("ByVal ")
            Else
                builder.Append("ByRef ")
            End If
            If param.IsParamArray Then
                builder.Append("ParamArray ")
            End If
            ' $i$ and $ii$ surround the parameter name.
            builder.Append("$i$")
            builder.Append(param.Name)
            builder.Append("$ii$ As ")
            builder.Append(Me.TypeLink(param.TypeRef))
            If Not param.IsParamArray Then
                builder.Append(param.TypeRef.ArraySuffix)
            Else
                builder.Append("()")
            End If
            If param.IsOptional And Not param.IsParamArray Then
                builder.Append(" = ")
                ' The default value is source text, so its dollar signs are doubled.
                builder.Append(param.DefaultValue.Replace("$", "$$"))
            End If
        Next
        builder.Append(" _")
        builder.Append("$EOL$")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Title form of the parameter list: types only, comma-separated, on one line. ByVal is left
    ''' out and only ByRef is shown, e.g. "ByRef Integer, ParamArray String()".
    ''' </summary>
    Private Function ParameterTypesList() As String
        If Me._member.GetParamCollection().Count <= 0 Then
            Return String.Empty
        End If

        Dim builder As New StringBuilder()
        Dim isFirst As Boolean = True
        For Each param As ParamInfo In Me._member.GetParamCollection()
            If Not isFirst Then
                builder.Append(", ")
            End If
            isFirst = False
            If param.IsOptional And Not param.IsParamArray Then
                builder.Append("Optional ")
            End If
            If Not param.IsByVal Then
                builder.Append("ByRef ")
            End If
            If param.IsParamArray Then
                builder.Append("ParamArray ")
            End If
            ' Uses plain mapped names instead of links, so titles carry no cross-references.
            builder.Append(VbDeclarationWriter.MapToVbTypeName(param.TypeRef.ShortName))
            If Not param.IsParamArray Then
                builder.Append(param.TypeRef.ArraySuffix)
            Else
                builder.Append("()")
            End If
        Next param
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Writes "Const Name As Type", adding " = expression" only when the initializer text is not
    ''' empty.
    ''' </summary>
    Private Function ConstantDeclaration() As String
        Dim builder As New StringBuilder()
        Dim constantItem As FieldDocElement = CType(Me._member, FieldDocElement)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier()) ' Shadows
        builder.Append("Const ")
        builder.Append(constantItem.PureName)
        builder.Append(" As ")
        builder.Append(Me.TypeLink(constantItem.ReturnTypeParameter.TypeRef))
        builder.Append(constantItem.ReturnTypeParameter.TypeRef.ArraySuffix)
        If Me._member.InitExpression.Length = 0 Then
        Else
            builder.Append(" = ")
            builder.Append(VbDeclarationWriter.EscapeDollarSigns(constantItem.InitExpression))
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Writes no "Dim" keyword. The declaration is modifiers followed directly by the name, e.g.
    ''' "Private Shared ReadOnly Name As Type".
    ''' </summary>
    Private Function VariableDeclaration() As String
        Dim builder As New StringBuilder()
        Dim variableItem As VariableElement = CType(Me._member, VariableElement)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        If variableItem.IsShared Then
            builder.Append("Shared ")
        End If
        builder.Append(Me.GetShadowsModifier()) ' Shadows
        If variableItem.IsReadOnly Then
            builder.Append("ReadOnly ")
        End If
        If variableItem.IsWithEvents Then
            builder.Append("WithEvents ")
        End If
        builder.Append(variableItem.PureName)
        builder.Append(" As ")
        builder.Append(Me.TypeLink(variableItem.ReturnTypeParameter.TypeRef))
        builder.Append(variableItem.ReturnTypeParameter.TypeRef.ArraySuffix)
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Each further implemented interface goes on a continued line, indented with spaces under the
    ''' first interface name.
    ''' </summary>
    Private Function StructureDeclaration() As String
        Dim builder As New StringBuilder()
        Dim structureItem As StructureDocElement = CType(Me._member, StructureDocElement)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier()) ' Shadows
        builder.Append("Structure ")
        builder.Append(Me._member.PureName)
        builder.Append(Me.TypeParametersDeclaration())
        If structureItem.ImplementedInterfaces.Count > 0 Then
            builder.Append("$EOL$")
            builder.Append("    Implements ")
            Dim isFirst As Boolean = True
            For Each interfaceType As TypeReference In structureItem.ImplementedInterfaces
                If Not isFirst Then
                    builder.Append(", _$EOL$               ")
                End If
                isFirst = False
                builder.Append(Me.TypeLink(interfaceType))
            Next interfaceType
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Modules get only attributes, access and "Module Name", with no Shadows, inheritance or
    ''' interface clauses.
    ''' </summary>
    Private Function ClassDeclaration() As String
        Dim builder As New StringBuilder()
        Dim classItem As ClassElement = CType(Me._member, ClassElement)
        If classItem.ElementKind <> EnvDTE.vsCMElement.vsCMElementModule Then
            ' Class
            builder.Append(Me.GetAttributesText())
            builder.Append(Me.GetAccessModifier())
            builder.Append(Me.GetShadowsModifier()) ' Shadows
            If classItem.IsAbstract Then
                builder.Append("MustInherit ")
            End If
            If classItem.IsNotInheritable Then
                builder.Append("NotInheritable ")
            End If
            builder.Append("Class ")
            builder.Append(Me._member.PureName)
            builder.Append(Me.TypeParametersDeclaration())
            ' The Inherits line is omitted when the base type is System.Object, which every class
            ' inherits anyway.
            If Not classItem.BaseType.FullName.Equals("System.Object") Then
                builder.Append("$EOL$")
                builder.Append("    Inherits ")
                builder.Append(Me.TypeLink(classItem.BaseType))
            End If
            If classItem.ImplementedInterfaces.Count > 0 Then
                builder.Append("$EOL$")
                builder.Append("    Implements ")
                Dim isFirst As Boolean = True
                For Each interfaceType As TypeReference In classItem.ImplementedInterfaces
                    If Not isFirst Then
                        builder.Append(", _$EOL$               ")
                    End If
                    isFirst = False
                    builder.Append(Me.TypeLink(interfaceType))
                Next interfaceType
            End If
        Else
            ' Module
            builder.Append(Me.GetAttributesText())
            builder.Append(Me.GetAccessModifier())
            builder.Append("Module ")
            builder.Append(Me._member.PureName)
        End If
        Return builder.ToString()
    End Function

    Private Function InterfaceDeclaration() As String
        Dim builder As New StringBuilder()
        Dim interfaceItem As InterfaceElement = CType(Me._member, InterfaceElement)
        builder.Append(Me.GetAttributesText())
        builder.Append(Me.GetAccessModifier())
        builder.Append(Me.GetShadowsModifier()) ' Shadows
        builder.Append("Interface ")
        builder.Append(Me._member.PureName)
        builder.Append(Me.TypeParametersDeclaration())
        If interfaceItem.GetInherits().Count > 0 Then
            builder.Append("$EOL$")
            builder.Append("    Inherits ")
            Dim isFirst As Boolean = True
            For Each baseType As TypeReference In interfaceItem.GetInherits()
                If Not isFirst Then
                    builder.Append(", _$EOL$             ")
                End If
                isFirst = False
                builder.Append(Me.TypeLink(baseType))
            Next baseType
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' A full name found as a key in the member's TypeNameMap is written as that full name, without
    ''' a link. Otherwise a link labelled with the mapped Visual Basic name is made, e.g. ShortName
    ''' "Int32" shown as "Integer" with cref "T:System.Int32".
    ''' </summary>
    Private Function TypeLink(ByVal typeRef As TypeReference) As String

        Dim builder As New StringBuilder()
        Dim mappedName As String = Nothing
        If Me._member.TypeNameMap.TryGetValue(typeRef.FullName, mappedName) Then
            builder.Append(typeRef.FullName)
        Else
            Dim reference As New DocReference(Me._member.Repository)
            reference.Label = VbDeclarationWriter.MapToVbTypeName(typeRef.ShortName)
            reference.CrefName = ("T:" + typeRef.FullName)
            builder.Append(Me._converter.ConvertItem(reference))
        End If
        ' Generic arguments are linked recursively, and each one is followed by its own array
        ' suffix. A type argument that is itself generic therefore nests a further "(Of ...)".
        If typeRef.IsGeneric Then
            builder.Append("(Of ")
            Dim isFirst As Boolean = True
            For Each argument As TypeReference In typeRef.TypeArguments
                If Not isFirst Then
                    builder.Append(", ")
                End If
                isFirst = False
                builder.Append(Me.TypeLink(argument))
                builder.Append(argument.ArraySuffix)
            Next
            builder.Append(")")
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Each type parameter gets its own continued line inside "(Of ... )". Constraints after " As "
    ''' are written as the keywords Class, Structure and New, or as links to constraint types.
    ''' Result e.g. "(Of _$EOL$   $i$T$ii$ As {Class, New})".
    ''' </summary>
    Private Function TypeParametersDeclaration() As String
        If Me._member.GetTypeParamCollection().Count > 0 Then
            Dim builder As New StringBuilder()
            Dim isFirst As Boolean = True
            builder.Append("(Of ")
            For Each typeParam As ITypeParameter In Me._member.GetTypeParamCollection()
                If Not isFirst Then
                    builder.Append(",")
                End If
                isFirst = False
                builder.Append(" _")
                builder.Append("$EOL$")
                builder.Append("   ")
                builder.Append("$i$")
                builder.Append(typeParam.Name)
                builder.Append("$ii$")
                If typeParam.Constraints.Count > 0 Then
                    builder.Append(" As ")
                    ' Braces are written only when Count of Constraints is above one, for example
                    ' "T As {Class, New}" but "T As IComparable".
                    If typeParam.Constraints.Count > 1 Then
                        builder.Append("{")
                    End If
                    Dim isFirstConstraint As Boolean = True
                    For Each constraint As ParamInfo In typeParam.Constraints
                        If Not isFirstConstraint Then
                            builder.Append(", ")
                        End If
                        isFirstConstraint = False
                        Select Case True
                            Case constraint.Name.Equals("Class")
                                builder.Append(constraint.Name)
                            Case constraint.Name.Equals("Structure")
                                builder.Append(constraint.Name)
                            Case constraint.Name.Equals("New")
                                builder.Append(constraint.Name)
                            Case Else
                                builder.Append(Me.TypeLink(constraint.TypeRef))
                        End Select
                    Next
                    If typeParam.Constraints.Count > 1 Then
                        builder.Append("}")
                    End If
                End If
            Next
            builder.Append(")")
            Return builder.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Title form: names only on one line, e.g. "(Of T, U)". It is gated by IsGeneric, not by the
    ''' count of type parameters.
    ''' </summary>
    Private Function TypeParametersList() As String
        If Not Me._member.IsGeneric Then Return String.Empty
        Dim isFirst As Boolean = True

        Dim builder As New StringBuilder("(Of ")
        For Each typeParam As ITypeParameter In Me._member.GetTypeParamCollection()
            If Not isFirst Then
                builder.Append(", ")
            End If
            isFirst = False
            builder.Append(typeParam.Name)
        Next typeParam
        builder.Append(")")
        Return builder.ToString()
    End Function

#End Region

End Class
