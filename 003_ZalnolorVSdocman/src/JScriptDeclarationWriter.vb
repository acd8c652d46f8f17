' Builds the JScript form of a documented member's declaration and title. The text contains
' markers such as $EOL$ for line breaks, $i$…$ii$ around parameter names, and $TEXT-…$
' placeholders for constructs JScript cannot express. GetDeclaration and GetTitleText are the
' entry points. They switch off HelpSettings.AutoRefresh, choose a builder from the member's
' runtime type, and then put the setting back. The builders assemble modifiers, attributes and
' names, and they turn every type reference into a link through GetTypeLink. That method throws
' the private exception for generic types, and the entry points catch it and return the generic
' marker in place of the partial text. The project profile decides whether attributes are printed
' and which accessor access levels are documented.
Imports System.Text

Imports Zalnolor.VSdocman.Settings

''' <summary>
''' Creates JScript syntax of code elements.
''' </summary>
Friend Class JScriptDeclarationWriter
    Implements ITextSource

#Region "Instance fields"

    ''' <summary>
    ''' This is the member being rendered. Its runtime type chooses the builder, and it supplies the
    ''' profile and the text converter used below.
    ''' </summary>
    Private ReadOnly member As CodeMember2
    Private ReadOnly profile As ProjectProfile
    ''' <summary>
    ''' Turns DocReference objects into link text. GetTypeLink and GetPropertyElementSyntax use it.
    ''' </summary>
    Private ReadOnly helper As ITextConverter

#End Region

#Region "Private Exception"

    ''' <summary>
    ''' Thrown by GetTypeLink when a referenced type is generic. GetDeclaration and GetTitleText
    ''' catch it and return the generic marker in place of the partly built text.
    ''' </summary>
    Private Class GenericNotSupportedException
        Inherits ApplicationException

        Public Overrides ReadOnly Property Message() As String
            Get
                ' Same marker GetDeclaration returns directly for generic members, so both paths give
                ' identical output.
                Return "$TEXT-JSCRIPT-DOESNT-SUPPORT-GENERIC$"
            End Get
        End Property

    End Class

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The profile and converter are taken from the member itself, so every builder works against
    ''' that member's project settings and repository.
    ''' </summary>
    Public Sub New(ByVal codeMember As CodeMember2)
        member = codeMember
        profile = codeMember.ProjectSettings
        helper = member.Repository.TextConverter
    End Sub

#End Region

#Region "Implementation"

    ''' <summary>
    ''' Maps VB keywords and CLR short names to JScript type names. For example, "Int32" and
    ''' "Integer" both give "int", "Single" gives "float", "Date" gives "DateTime", and "bool" gives
    ''' "boolean".
    ''' </summary>
    Friend Shared Function ConvertVbTypeName(ByVal typeName As String) As String
        Dim text As String = String.Empty
        Select Case typeName
            Case "Integer", "Int32"
                text = "int"
                Exit Select
            Case "Short", "Int16"
                text = "short"
                Exit Select
            Case "Long", "Int64"
                text = "long"
                Exit Select
            Case "Decimal", "Byte", "Char", "Double"
                ' These four names only change case, so "Decimal" becomes "decimal".
                text = typeName.ToLower()
                Exit Select
            Case "Date"
                text = "DateTime"
                Exit Select
            Case "Boolean", "bool"
                text = "boolean"
                Exit Select
            Case "Single"
                text = "float"
                Exit Select
            Case "Object"
                text = "object"
                Exit Select
            ' Names not listed pass through unchanged, so "String" or a user type name stays as
            ' written.
            Case Else
                text = typeName
                Exit Select
        End Select
        Return text
    End Function

    ''' <summary>
    ''' Turns VB array suffixes into JScript ones. For example, "()" becomes "[]" and "(,)" becomes
    ''' "[,]".
    ''' </summary>
    Friend Shared Function ReplaceParensWithBrackets(ByVal value As String) As String
        value = value.Replace("(", "[")
        value = value.Replace(")", "]")
        Return value
    End Function

    ''' <summary>
    ''' Rewrites a VB constant initializer into JScript literal form. It is used for the value after
    ''' "=" in const declarations.
    ''' </summary>
    Friend Shared Function ConvertConstantValue(ByVal value As String) As String
        Try
            ' "$" is doubled so that a literal dollar sign is not read as the start of a marker.
            ' Because of this, a value containing "$" never matches the keyword cases below. For
            ' example, " True " trims to "True" and returns "true", while "A$B" returns "A$$B".
            value = value.Trim().Replace("$", "$$")
            Select Case value
                Case "False"
                    Return "false"
                Case "True"
                    Return "true"
                Case "Nothing"
                    Return "null"
                Case Else
                    Return value
            End Select
        Catch ex As Exception
            Return value
        End Try
    End Function

    ''' <summary>
    ''' Gives the member's own access keyword with a trailing space, so the caller can append the
    ''' next word directly. For example, Friend gives "internal " and Protected Friend gives
    ''' "internal protected ".
    ''' </summary>
    Private Function GetAccessModifier() As String
        Try
            ' Interface members get no access keyword. If reading the parent kind throws, the
            ' error is ignored and the normal access mapping is used.
            If member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch ex As Exception
        End Try
        Select Case member.Accessibility
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                Return "public "
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                Return "private "
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                Return "internal "
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                Return "protected "
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                Return "internal protected "
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Same mapping as above, but for an access level passed in. Property accessors whose access
    ''' differs from the property's use this overload.
    ''' </summary>
    Private Function GetAccessModifier(ByVal access As EnvDTE.vsCMAccess) As String
        Try
            If member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch ex As Exception
        End Try
        Select Case access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                Return "public "
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                Return "private "
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                Return "internal "
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                Return "protected "
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                Return "internal protected "
            Case Else
                Return String.Empty
        End Select
    End Function

    Private Function GetMemberAttributes() As String
        Return GetAttributes(member.Attributes)
    End Function

    ''' <summary>
    ''' Renders attributes as a block, one per line, each indented three spaces. For example,
    ''' ObsoleteAttribute with value "\"x\"" and no target becomes "$EOL$   Obsolete(\"x\")$EOL$". A
    ''' null or empty list, or a profile with removeAttributes set, gives an empty string.
    ''' </summary>
    Private Function GetAttributes(ByVal attributes As List(Of AttributeInfo)) As String
        If Not (attributes Is Nothing) AndAlso attributes.Count <> 0 AndAlso Not profile.removeAttributes Then
            Try
                Dim stringBuilder As New StringBuilder()
                If attributes.Count > 0 Then
                    ' The opening break puts the first attribute on its own line. GetParameters
                    ' relies on this break to start each parameter's line.
                    stringBuilder.Append("$EOL$")
                End If
                For Each attribute As AttributeInfo In attributes
                    Dim attributeName As String = attribute.Name
                    ' Nine is the length of "Attribute", so "SerializableAttribute" is shortened
                    ' to "Serializable".
                    If attributeName.EndsWith("Attribute") Then
                        attributeName = attributeName.Substring(0, attributeName.Length - 9)
                    End If
                    stringBuilder.Append("   ")
                    ' A target such as "assembly" is written as a prefix, giving "   assembly:
                    ' Name(...)".
                    If attribute.Target.Length > 0 Then
                        stringBuilder.Append(attribute.Target)
                        stringBuilder.Append(": ")
                    End If
                    stringBuilder.Append(attributeName)
                    stringBuilder.Append("(")
                    ' Dollar signs in the argument text are doubled so they do not form markers.
                    stringBuilder.Append(attribute.Value.Replace("$", "$$"))
                    stringBuilder.Append(")$EOL$")
                Next
                Return stringBuilder.ToString()
            Catch ex As Exception
                ' Any failure while building the block drops all attributes rather than returning
                ' a partial block.
                Return String.Empty
            End Try
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Adds an "Extension()" line for extension methods, but only when that attribute is absent
    ''' from the member's list, so GetMemberAttributes never prints it twice.
    ''' </summary>
    Private Function GetExtensionAttribute() As String
        Try
            Dim stringBuilder As New StringBuilder()
            If Not profile.removeAttributes AndAlso member.FindAttribute("System.Runtime.CompilerServices.ExtensionAttribute") Is Nothing Then
                ' The line break is needed only when no other attributes exist. Otherwise the
                ' attribute block has already ended with $EOL$.
                If member.Attributes.Count = 0 Then
                    stringBuilder.Append("$EOL$")
                End If
                stringBuilder.Append("   Extension()$EOL$")
            End If
            Return stringBuilder.ToString()
        Catch ex As Exception
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' A VB Shadows member is rendered with the JScript "hide" modifier.
    ''' </summary>
    Private Function GetHideModifier() As String
        If member.IsShadows Then
            Return "hide "
        End If
        Return String.Empty
    End Function

#Region "Public region members"

    ''' <summary>
    ''' Returns the full declaration for the member. The result is empty for enums, namespaces and
    ''' any type not listed below.
    ''' </summary>
    Friend Function GetDeclaration() As String Implements ITextSource.GetDeclaration
        ' Generic members are rejected up front, before AutoRefresh is touched. Generic types
        ' referenced inside the declaration are caught later through GetTypeLink.
        If member.IsGeneric Then
            Return "$TEXT-JSCRIPT-DOESNT-SUPPORT-GENERIC$"
        End If
        Dim result As String = String.Empty
        ' AutoRefresh is saved and switched off while the builders read the member, and the saved
        ' value is written back after the build and the generic catch.
        Dim previousAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Try
            ' The first matching TypeOf check wins, so order matters. Operator types are tested
            ' before MethodMember, and PropertyElement before PropertyDocumenter, so a member
            ' matching both gets the earlier builder.
            Select Case True
                Case TypeOf member Is OperatorMember
                    result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-OVERLOADED-OPERATOR$"
                Case TypeOf member Is OperatorMethod
                    result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-OVERLOADED-OPERATOR$"
                Case TypeOf member Is MethodMember
                    result = GetMethodSyntax()
                Case TypeOf member Is PropertyElement
                    result = GetPropertyElementSyntax()
                Case TypeOf member Is PropertyDocumenter
                    result = GetPropertySyntax()
                Case TypeOf member Is EventMember
                    result = GetEventSyntax()
                Case TypeOf member Is DelegateMember
                    result = GetDelegateSyntax()
                Case TypeOf member Is MethodDocumentation
                    result = GetDllImportSyntax()
                Case TypeOf member Is FieldDocElement
                    result = GetConstantSyntax()
                Case TypeOf member Is VariableElement
                    result = GetVariableSyntax()
                Case TypeOf member Is EnumDocElement
                    result = String.Empty
                Case TypeOf member Is StructureDocElement
                    result = GetStructureSyntax()
                Case TypeOf member Is ClassElement
                    result = GetClassSyntax()
                Case TypeOf member Is InterfaceElement
                    result = GetInterfaceSyntax()
                Case TypeOf member Is NamespaceDocElement
                    result = String.Empty
            End Select
        Catch ex As GenericNotSupportedException
            result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-GENERIC$"
        End Try
        HelpSettings.AutoRefresh = previousAutoRefresh
        Return result
    End Function

    ''' <summary>
    ''' Returns a short title for operators, methods, properties and events, and an empty string for
    ''' every other kind. Method titles use plain type names, so here the generic marker can only
    ''' arise through property accessors, which call GetTypeLink.
    ''' </summary>
    Friend Function GetTitleText() As String Implements ITextSource.GetTitleText
        Dim result As String = String.Empty
        Dim previousAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Try
        Select Case True
            Case TypeOf member Is OperatorMember
                result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-OVERLOADED-OPERATOR$"
            Case TypeOf member Is OperatorMethod
                result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-OVERLOADED-OPERATOR$"
            Case TypeOf member Is MethodMember
                result = GetMethodTitle()
            Case TypeOf member Is PropertyDocumenter
                result = GetPropertyTitle()
            Case TypeOf member Is EventMember
                result = GetEventTitle()
            Case Else
                result = String.Empty
        End Select
        Catch ex As GenericNotSupportedException
            result = "$TEXT-JSCRIPT-DOESNT-SUPPORT-GENERIC$"
        End Try
        HelpSettings.AutoRefresh = previousAutoRefresh
        Return result
    End Function

#End Region

#Region "Private methods"

    ''' <summary>
    ''' DLL imports, delegates, events and structures cannot be declared in JScript, so their
    ''' builders return a fixed marker. Event titles read "N/A".
    ''' </summary>
    Private Function GetDllImportSyntax() As String
        Return "$TEXT-JSCRIPT-CANNOT-DEFINE-DLLIMPORT$"
    End Function

    Private Function GetDelegateSyntax() As String
        Return "$TEXT-JSCRIPT-CANNOT-DEFINE-DELEGATE$"
    End Function

    Private Function GetEventSyntax() As String
        Return "$TEXT-JSCRIPT-CANNOT-DEFINE-EVENT$"
    End Function

    Private Function GetEventTitle() As String
        Return "N/A"
    End Function

    ''' <summary>
    ''' A property is shown as separate getter and setter functions, each carrying the property's
    ''' attributes. Either accessor may be left out because it does not exist or because its access
    ''' level is not documented.
    ''' </summary>
    Private Function GetPropertySyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim prop As PropertyDocumenter = DirectCast(member, PropertyDocumenter)
        ' JScript accessors cannot take extra parameters, so any parameterized property gets a
        ' marker instead of syntax.
        If prop.GetParamCollection().Count > 0 Then
            Return "$TEXT-JSCRIPT-CANNOT-DEFINE-PROPERTY-WITH-PARAMETERS$"
        End If
        Dim getterPrinted As Boolean = False
        Dim getter As String = GetPropertyGetter(prop, True)
        If getter.Length > 0 Then
            stringBuilder.Append(getter)
            getterPrinted = True
        End If
        Dim setter As String = GetPropertySetter(prop, True)
        If setter.Length > 0 Then
            ' The setter goes on its own line only when a getter was printed before it.
            If getterPrinted Then
                stringBuilder.Append("$EOL$")
            End If
            stringBuilder.Append(setter)
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Renders the getter as a function. Modifiers come in this order: access, attributes (when
    ''' requested), hide, static, final, abstract. The return type follows as a link. For example,
    ''' Public Shared ReadOnly Count As Integer gives "public static function get Count() : " plus a
    ''' link labelled "int" and ";".
    ''' </summary>
    Private Function GetPropertyGetter(ByVal prop As PropertyDocumenter, ByVal includeAttributes As Boolean) As String
        If prop.HasGetter Then
            Dim stringBuilder As New StringBuilder()
            Dim text As String = GetAccessModifier()
            ' When the getter shares the property's access, the property's own modifier is kept.
            If prop.GetterAccess = prop.Accessibility Then
                ' nothing to do here
            Else
                Dim isInterfaceMember As Boolean = False
                Try
                    If member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterfaceMember = True
                    End If
                Catch ex As Exception
                End Try
                ' Outside an interface, a getter whose own access level is excluded by the profile
                ' is dropped entirely, returning an empty string. Inside an interface, the
                ' overload returns no keyword anyway.
                If Not isInterfaceMember AndAlso Not IsAccessDocumented(prop.GetterAccess) Then
                    Return String.Empty
                Else
                    text = GetAccessModifier(prop.GetterAccess)
                End If
            End If
            stringBuilder.Append(text)
            If includeAttributes Then
                stringBuilder.Append(GetMemberAttributes())
            End If
            stringBuilder.Append(GetHideModifier())
            ' Module members are rendered as static even when they are not declared Shared.
            If Not prop.IsShared Then
                If member.IsModule Then
                    stringBuilder.Append("static ")
                End If
            Else
                stringBuilder.Append("static ")
            End If
            If prop.IsNotOverridable Then
                stringBuilder.Append("final ")
            End If
            If prop.IsMustOverride Then
                stringBuilder.Append("abstract ")
            End If
            stringBuilder.Append("function get ")
            stringBuilder.Append(prop.PureName)
            stringBuilder.Append("() : ")
            stringBuilder.Append(GetTypeLink(prop.ReturnTypeParameter.TypeRef))
            stringBuilder.Append(ReplaceParensWithBrackets(prop.ReturnTypeParameter.TypeRef.ArraySuffix))
            stringBuilder.Append(";")
            Return stringBuilder.ToString()
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Renders the setter as "function set Name(value : Type);". It uses the same access, omission
    ''' and modifier rules as the getter, and the property's type gives the value parameter's type.
    ''' </summary>
    Private Function GetPropertySetter(ByVal prop As PropertyDocumenter, ByVal includeAttributes As Boolean) As String
        If prop.HasSetter Then
            Dim stringBuilder As New StringBuilder()
            Dim text As String = GetAccessModifier()
            If prop.SetterAccess = prop.Accessibility Then
                ' nothing to do here
            Else
                Dim isInterfaceMember As Boolean = False
                Try
                    If member.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterfaceMember = True
                    End If
                Catch ex As Exception
                End Try
                If Not isInterfaceMember AndAlso Not IsAccessDocumented(prop.SetterAccess) Then
                    Return String.Empty
                Else
                    text = GetAccessModifier(prop.SetterAccess)
                End If
            End If
            stringBuilder.Append(text)
            If includeAttributes Then
                stringBuilder.Append(GetMemberAttributes())
            End If
            stringBuilder.Append(GetHideModifier())
            If Not prop.IsShared Then
                If member.IsModule Then
                    stringBuilder.Append("static ")
                End If
            Else
                stringBuilder.Append("static ")
            End If
            If prop.IsNotOverridable Then
                stringBuilder.Append("final ")
            End If
            If prop.IsMustOverride Then
                stringBuilder.Append("abstract ")
            End If
            stringBuilder.Append("function set ")
            stringBuilder.Append(prop.PureName)
            stringBuilder.Append("(")
            stringBuilder.Append("value : ")
            stringBuilder.Append(GetTypeLink(prop.ReturnTypeParameter.TypeRef))
            stringBuilder.Append(ReplaceParensWithBrackets(prop.ReturnTypeParameter.TypeRef.ArraySuffix))
            stringBuilder.Append(");")
            Return stringBuilder.ToString()
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' A property element is rendered as "$TEXT-SEE$ " followed by links to the getter and setter
    ''' of its dependency property, separated by ", " when both exist. Each link is labelled with
    ''' the accessor's name.
    ''' </summary>
    Private Function GetPropertyElementSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim propertyElement As PropertyElement = DirectCast(member, PropertyElement)
        stringBuilder.Append("$TEXT-SEE$ ")
        Dim reference As DocReference
        If propertyElement.HasGetter Then
            reference = New DocReference(propertyElement.DependencyProperty.GetAccessor, member)
            reference.Label = propertyElement.DependencyProperty.GetAccessor.PureName
            stringBuilder.Append(helper.ConvertItem(reference))
        End If
        If propertyElement.HasSetter Then
            If propertyElement.HasGetter Then
                stringBuilder.Append(", ")
            End If
            reference = New DocReference(propertyElement.DependencyProperty.SetAccessor, member)
            reference.Label = propertyElement.DependencyProperty.SetAccessor.PureName
            stringBuilder.Append(helper.ConvertItem(reference))
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Checks the access level against the profile's matching flag. For example, Protected depends
    ''' on comProtected and Friend on comFriend.
    ''' </summary>
    Private Function IsAccessDocumented(ByVal access As EnvDTE.vsCMAccess) As Boolean
        Select Case access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                If Not profile.comPublic Then
                    Return False
                End If
                Exit Select
            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                If Not profile.comPrivate Then
                    Return False
                End If
                Exit Select
            Case EnvDTE.vsCMAccess.vsCMAccessProject
                If Not profile.comFriend Then
                    Return False
                End If
                Exit Select
            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                If Not profile.comProtected Then
                    Return False
                End If
                Exit Select
            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                If Not profile.comProtectedFriend Then
                    Return False
                End If
                Exit Select
            ' Any access level not listed is treated as not documented.
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Builds the property title the same way as the syntax but without attributes. A parameterized
    ''' property gives "N/A" instead of a marker.
    ''' </summary>
    Private Function GetPropertyTitle() As String
        Dim stringBuilder As New StringBuilder()
        Dim prop As PropertyDocumenter = DirectCast(member, PropertyDocumenter)
        If prop.GetParamCollection().Count > 0 Then
            Return "N/A"
        End If
        Dim getterPrinted As Boolean = False
        Dim getter As String = GetPropertyGetter(prop, False)
        If getter.Length > 0 Then
            stringBuilder.Append(getter)
            getterPrinted = True
        End If
        Dim setter As String = GetPropertySetter(prop, False)
        If setter.Length > 0 Then
            If getterPrinted Then
                stringBuilder.Append("$EOL$")
            End If
            stringBuilder.Append(setter)
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Builds a method declaration in the form: modifiers, "function", name, parameter list,
    ''' optional return type, then ";". Each parameter sits on its own line through GetParameters,
    ''' and types are rendered as links.
    ''' </summary>
    Private Function GetMethodSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim method As MethodMember = DirectCast(member, MethodMember)
        stringBuilder.Append(GetAccessModifier())
        stringBuilder.Append(GetMemberAttributes())
        ' The Extension attribute is added only for extension methods, after the ordinary
        ' attributes.
        If method.IsExtensionMethod Then
            stringBuilder.Append(GetExtensionAttribute())
        End If
        stringBuilder.Append(GetHideModifier())
        If Not method.IsShared Then
            If member.IsModule Then
                stringBuilder.Append("static ")
            End If
        Else
            stringBuilder.Append("static ")
        End If
        If method.IsNotOverridable Then
            stringBuilder.Append("final ")
        End If
        If method.IsMustOverride Then
            stringBuilder.Append("abstract ")
        End If
        stringBuilder.Append("function ")
        ' A constructor is named after its containing type, as in JScript constructor syntax,
        ' rather than after its own name.
        If method.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            stringBuilder.Append(method.PureName)
        Else
            stringBuilder.Append(method.ParentName)
        End If
        stringBuilder.Append("(")
        stringBuilder.Append(GetParameters())
        stringBuilder.Append(")")
        ' Methods that return nothing (VB Subs) get no " : Type" part.
        If Not method.ReturnsVoid Then
            stringBuilder.Append(" : ")
            stringBuilder.Append(GetTypeLink(method.ReturnTypeParameter.TypeRef))
            stringBuilder.Append(ReplaceParensWithBrackets(method.ReturnTypeParameter.TypeRef.ArraySuffix))
        End If
        stringBuilder.Append(";")
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Same shape as GetMethodSyntax, but without attributes. Parameters are listed as bare
    ''' converted type names rather than named links, so "(a As Integer, b() As String) As Date"
    ''' gives "(int, String[]) : DateTime".
    ''' </summary>
    Private Function GetMethodTitle() As String
        Dim stringBuilder As New StringBuilder()
        Dim method As MethodMember = DirectCast(member, MethodMember)
        stringBuilder.Append(GetAccessModifier())
        stringBuilder.Append(GetHideModifier())
        If Not method.IsShared Then
            If member.IsModule Then
                stringBuilder.Append("static ")
            End If
        Else
            stringBuilder.Append("static ")
        End If
        If method.IsNotOverridable Then
            stringBuilder.Append("final ")
        End If
        If method.IsMustOverride Then
            stringBuilder.Append("abstract ")
        End If
        stringBuilder.Append("function ")
        If method.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            stringBuilder.Append(method.PureName)
        Else
            stringBuilder.Append(method.ParentName)
        End If
        stringBuilder.Append("(")
        stringBuilder.Append(GetParameterTypes())
        stringBuilder.Append(")")
        If Not method.ReturnsVoid Then
            stringBuilder.Append(" : ")
            stringBuilder.Append(ConvertVbTypeName(method.ReturnTypeParameter.TypeRef.ShortName))
            stringBuilder.Append(ReplaceParensWithBrackets(method.ReturnTypeParameter.TypeRef.ArraySuffix))
        End If
        stringBuilder.Append(";")
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Lists the parameters with each one on its own line, and adds a closing break so ")" starts a
    ''' new line. For example, (a As Integer) gives "$EOL$    $i$a$ii$ : " plus a link labelled
    ''' "int" and "$EOL$". No parameters gives an empty string, so the result is "()".
    ''' </summary>
    Private Function GetParameters() As String
        If member.GetParamCollection().Count > 0 Then
            Dim stringBuilder As StringBuilder = New StringBuilder()
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In member.GetParamCollection()
                If Not isFirst Then
                    ' The comma is appended before the next parameter's leading break, so it ends
                    ' the previous line.
                    stringBuilder.Append(",")
                End If
                isFirst = False
                Dim attributes As String = GetAttributes(param.Attributes)
                ' The attribute block already starts with a break. Without attributes, a bare
                ' break starts the parameter's line instead.
                If attributes.Length > 0 Then
                    stringBuilder.Append(attributes)
                Else
                    stringBuilder.Append("$EOL$")
                End If
                stringBuilder.Append("   ")
                ' A ParamArray gets the JScript "... " rest prefix and a fixed "[]" suffix, in
                ' place of its declared array suffix.
                If param.IsParamArray Then
                    stringBuilder.Append("... ")
                End If
                ' The name is wrapped in $i$ and $ii$ markers.
                stringBuilder.Append(" $i$")
                stringBuilder.Append(param.Name)
                stringBuilder.Append("$ii$ : ")
                stringBuilder.Append(GetTypeLink(param.TypeRef))
                If Not param.IsParamArray Then
                    stringBuilder.Append(ReplaceParensWithBrackets(param.TypeRef.ArraySuffix))
                Else
                    stringBuilder.Append("[]")
                End If
            Next
            stringBuilder.Append("$EOL$")
            Return stringBuilder.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Lists parameter types only, separated by ", ", using converted short names with no links.
    ''' For example, a ParamArray of Object gives "... object[]".
    ''' </summary>
    Private Function GetParameterTypes() As String
        If member.GetParamCollection().Count > 0 Then
            Dim stringBuilder As StringBuilder = New StringBuilder()
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In member.GetParamCollection()
                If Not isFirst Then
                    stringBuilder.Append(", ")
                End If
                isFirst = False
                If param.IsParamArray Then
                    stringBuilder.Append("... ")
                End If
                stringBuilder.Append(ConvertVbTypeName(param.TypeRef.ShortName))
                If Not param.IsParamArray Then
                    stringBuilder.Append(ReplaceParensWithBrackets(param.TypeRef.ArraySuffix))
                Else
                    stringBuilder.Append("[]")
                End If
            Next
            Return stringBuilder.ToString()
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Renders a constant as "access attributes const Name : Type = value". For example, Public
    ''' Const Max As Integer = 10 gives "public const Max : " plus an int link and " = 10".
    ''' </summary>
    Private Function GetConstantSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim field As FieldDocElement = DirectCast(member, FieldDocElement)
        stringBuilder.Append(GetAccessModifier())
        stringBuilder.Append(GetMemberAttributes())
        stringBuilder.Append("const ")
        stringBuilder.Append(field.PureName)
        stringBuilder.Append(" : ")
        stringBuilder.Append(GetTypeLink(field.ReturnTypeParameter.TypeRef))
        stringBuilder.Append(ReplaceParensWithBrackets(field.ReturnTypeParameter.TypeRef.ArraySuffix))
        ' The " = value" part appears only when the field has an initializer. The value is
        ' converted through ConvertConstantValue, so Nothing becomes null.
        If field.InitExpression.Length <> 0 Then
            stringBuilder.Append(" = ")
            stringBuilder.Append(ConvertConstantValue(field.InitExpression))
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Renders a variable as its name and type link, with static and readonly modifiers where they
    ''' apply. Any initializer is not shown.
    ''' </summary>
    Private Function GetVariableSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim variable As VariableElement = DirectCast(member, VariableElement)
        stringBuilder.Append(GetAccessModifier())
        stringBuilder.Append(GetMemberAttributes())
        If Not variable.IsShared Then
            If member.IsModule Then
                stringBuilder.Append("static ")
            End If
        Else
            stringBuilder.Append("static ")
        End If
        If variable.IsReadOnly Then
            stringBuilder.Append("readonly ")
        End If
        stringBuilder.Append(variable.PureName)
        stringBuilder.Append(" : ")
        stringBuilder.Append(GetTypeLink(variable.ReturnTypeParameter.TypeRef))
        stringBuilder.Append(ReplaceParensWithBrackets(variable.ReturnTypeParameter.TypeRef.ArraySuffix))
        Return stringBuilder.ToString()
    End Function

    Private Function GetStructureSyntax() As String
        Return "$TEXT-JSCRIPT-CANNOT-DEFINE-STRUCTURE$"
    End Function

    ''' <summary>
    ''' Modules become "final class Name" with no base type or interface list. Classes get abstract
    ''' and final modifiers, an "extends" line unless the base is System.Object, and an "implements"
    ''' list.
    ''' </summary>
    Private Function GetClassSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim classElement As ClassElement = DirectCast(member, ClassElement)
        If classElement.ElementKind = EnvDTE.vsCMElement.vsCMElementModule Then
            stringBuilder.Append(GetAccessModifier())
            stringBuilder.Append(GetMemberAttributes())
            stringBuilder.Append("final class ")
            stringBuilder.Append(member.PureName)
        Else
            stringBuilder.Append(GetAccessModifier())
            stringBuilder.Append(GetMemberAttributes())
            If classElement.IsAbstract Then
                stringBuilder.Append("abstract ")
            End If
            If classElement.IsNotInheritable Then
                stringBuilder.Append("final ")
            End If
            stringBuilder.Append("class ")
            stringBuilder.Append(member.PureName)
            Dim text As String = classElement.BaseType.FullName
            If Not text.Equals("System.Object") Then
                stringBuilder.Append("$EOL$   extends ")
                stringBuilder.Append(GetTypeLink(classElement.BaseType))
            End If
            If classElement.ImplementedInterfaces.Count > 0 Then
                stringBuilder.Append("$EOL$   implements ")
                Dim isFirst As Boolean = True
                For Each interfaceType As TypeReference In classElement.ImplementedInterfaces
                    If Not isFirst Then
                        ' Further interfaces continue on new lines, indented to line up after
                        ' "implements".
                        stringBuilder.Append(",$EOL$              ")
                    End If
                    isFirst = False
                    stringBuilder.Append(GetTypeLink(interfaceType))
                Next
            End If
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Renders an interface with its inherited interfaces listed under "implements", one per line,
    ''' using the same continuation layout as classes.
    ''' </summary>
    Private Function GetInterfaceSyntax() As String
        Dim stringBuilder As New StringBuilder()
        Dim interfaceElement As InterfaceElement = DirectCast(member, InterfaceElement)
        stringBuilder.Append(GetAccessModifier())
        stringBuilder.Append(GetMemberAttributes())
        stringBuilder.Append("interface ")
        stringBuilder.Append(member.PureName)
        If interfaceElement.GetInherits().Count > 0 Then
            stringBuilder.Append("$EOL$   implements ")
            Dim isFirst As Boolean = True
            For Each baseType As TypeReference In interfaceElement.GetInherits()
                If Not isFirst Then
                    stringBuilder.Append(",$EOL$              ")
                End If
                isFirst = False
                stringBuilder.Append(GetTypeLink(baseType))
            Next
        End If
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Builds a link labelled with the JScript type name and targeting the type's "T:" + full name.
    ''' For example, System.Int32 gets the label "int" and the target "T:System.Int32".
    ''' </summary>
    Private Function GetTypeLink(ByVal typeRef As TypeReference) As String
        Dim stringBuilder As New StringBuilder()
        Dim reference As New DocReference(member.Repository)
        reference.Label = ConvertVbTypeName(typeRef.ShortName)
        reference.CrefName = "T:" & typeRef.FullName
        stringBuilder.Append(helper.ConvertItem(reference))
        ' The link is converted before this check, but for a generic type it is thrown away. The
        ' exception unwinds to GetDeclaration or GetTitleText, which replace the whole output with
        ' the generic marker.
        If typeRef.IsGeneric Then
            Throw New GenericNotSupportedException()
        End If
        Return stringBuilder.ToString()
    End Function

#End Region
#End Region

End Class
