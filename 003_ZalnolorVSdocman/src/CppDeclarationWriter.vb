' Renders a code member as Managed C++ text for documentation pages: a full declaration with
' linked type names, attributes and line markers, and a shorter plain title. GetDeclaration and
' GetTitleText pick a renderer by the member's runtime type, and HelpSettings.AutoRefresh stays
' off while that renderer runs. Each renderer builds its text from shared helpers: access
' modifiers, attribute blocks, parameter lists, generic headers, and GetTypeString, which turns
' type references into links through the repository's text converter. The output carries markers
' such as $EOL$ for line breaks and $i$...$ii$ around parameter names. Dollar signs in attribute
' values and constant values are doubled so they stay distinct from those markers.
Imports Zalnolor.VSdocman.Settings
Imports System.Text
Imports EnvDTE
Imports EnvDTE80

''' <summary>
''' Wraps one CodeMember2 and turns it into text on demand. No instance state changes after
''' construction, so repeated calls on the same instance give consistent results.
''' </summary>
Friend Class CppDeclarationWriter
    Implements ITextSource

#Region " Private fields "

    ''' <summary>
    ''' Member being rendered. Its concrete runtime type decides which Get...Syntax or Get...Title
    ''' function runs.
    ''' </summary>
    Private ReadOnly _codeMember As CodeMember2
    ''' <summary>
    ''' Project settings of the member. This class reads only its removeAttributes flag, which
    ''' suppresses every attribute block.
    ''' </summary>
    Private ReadOnly _projectProfile As ProjectProfile
    ''' <summary>
    ''' Turns DocReference objects into link text. It is used wherever a type name should become a
    ''' cross-reference.
    ''' </summary>
    Private ReadOnly _textConverter As ITextConverter
#End Region

#Region " Constructor "

    ''' <summary>
    ''' Captures the settings and the converter once from the member. Later changes to the member's
    ''' ProjectSettings or Repository.TextConverter are not seen by this instance.
    ''' </summary>
    Public Sub New(ByVal codeMember As CodeMember2)
        Me._codeMember = codeMember
        Me._projectProfile = codeMember.ProjectSettings
        Me._textConverter = Me._codeMember.Repository.TextConverter
    End Sub

#End Region

#Region " Internal visible functions "

    ''' <summary>
    ''' Maps a Visual Basic or CLR short type name to its C++ spelling. Names outside the table keep
    ''' their text, with "." turned into "::", so "Collections.Hashtable" becomes
    ''' "Collections::Hashtable". "Long" and "Int64" map to "__int64", "Date" to "DateTime", and
    ''' "Char" and "Double" are just lower-cased.
    ''' </summary>
    Friend Shared Function ToCppTypeName(ByVal typeName As String) As String
        Dim result As String = String.Empty
        Select Case typeName
            Case "Integer", "Int32"
                result = "int"

            Case "Short", "Int16"
                result = "short"

            Case "Long", "Int64"
                result = "__int64"

            Case "Char"
                result = typeName.ToLower

            Case "Double"
                Return typeName.ToLower

            Case "Date"
                result = "DateTime"

            Case "Boolean"
                result = "bool"

            Case "Single"
                result = "float"

            Case "Object"
                result = "object"

            Case "Void"
                result = "void"

            Case Else
                Return typeName.Replace(".", "::")

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Expects a name already passed through ToCppTypeName. It returns False for the listed C++
    ''' primitive spellings and True for anything else, including "DateTime" and "object".
    ''' </summary>
    Friend Shared Function IsReferenceType(ByVal typeName As String) As Boolean
        Dim cppName As String = typeName
        If cppName = "int" Then Return False
        If cppName = "short" OrElse cppName = "long" OrElse cppName = "__int64" OrElse cppName = "char" OrElse cppName = "double" OrElse cppName = "bool" OrElse cppName = "float" OrElse cppName = "void" Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Converts a VB array suffix to a managed C++ one: "()" becomes " __gc[]" and "(,)" becomes "
    ''' __gc[,]". An empty suffix stays empty, so non-array types get nothing appended.
    ''' </summary>
    Friend Shared Function FormatManagedArraySuffix(ByVal arraySuffix As String) As String
        Dim result As String = arraySuffix.Replace("(", "[")
        result = result.Replace(")", "]")
        If result.Length > 0 Then Return " __gc" & result
        Return result
    End Function

    ''' <summary>
    ''' Same bracket conversion as FormatManagedArraySuffix but without the " __gc" prefix. Title
    ''' text uses it, so "()" becomes "[]".
    ''' </summary>
    Friend Shared Function FormatArrayBrackets(ByVal arraySuffix As String) As String
        Dim result As String = arraySuffix.Replace("(", "[")
        result = result.Replace(")", "]")
        Return result
    End Function

    ''' <summary>
    ''' Renders a field initializer as C++ text. Boolean literals and Nothing get C++ spellings, and
    ''' a quoted string gets the S prefix of a managed string literal, so "abc" in quotes becomes
    ''' S"abc". The value is trimmed and its dollar signs doubled before matching, so " True " still
    ''' yields "true". A Nothing input throws inside Trim, the exception is caught, and Nothing is
    ''' returned.
    ''' </summary>
    Friend Shared Function FormatConstantValue(ByVal value As String) As String
        Try
            value = value.Trim().Replace("$", "$$")
            Select Case value
                Case "False"
                    Return "false"
                Case "True"
                    Return "true"
                Case "Nothing"
                    Return "null"
                Case Else
                    If value.StartsWith("""") Then Return "S" & value
                    Return value
            End Select
        Catch ex As Exception
            Return value
        End Try
    End Function

#End Region

#Region " Private functions "

    ''' <summary>
    ''' Access keyword for type declarations, written with a trailing space and no colon. Members
    ''' nested in an interface get no modifier. If ParentKind throws, the exception is swallowed and
    ''' the accessibility switch decides instead. Project (Friend) access renders as "private "
    ''' here, and any unlisted access level yields an empty string.
    ''' </summary>
    Private Function GetTypeAccessModifier() As String 'GetCppAccessString
        Try
            If Me._codeMember.ParentKind = vsCMElement.vsCMElementInterface Then Return String.Empty
        Catch : End Try

        Select Case Me._codeMember.Accessibility
            Case vsCMAccess.vsCMAccessPublic : Return "public "
            Case vsCMAccess.vsCMAccessPrivate : Return "private "
            Case vsCMAccess.vsCMAccessProject : Return "private "
            Case vsCMAccess.vsCMAccessProtected : Return "protected "
            Case vsCMAccess.vsCMAccessProjectOrProtected : Return "public protected "
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Access label for member declarations, written in C++ label form ending in ": ". It follows
    ''' the same interface rule as GetTypeAccessModifier, but Project access renders as "public
    ''' private: " rather than "private ".
    ''' </summary>
    Private Function GetMemberAccessModifier() As String 'GetCppAccessString
        Try
            If Me._codeMember.ParentKind = vsCMElement.vsCMElementInterface Then Return String.Empty
        Catch : End Try

        Select Case Me._codeMember.Accessibility
            Case vsCMAccess.vsCMAccessPublic : Return "public: "
            Case vsCMAccess.vsCMAccessPrivate : Return "private: "
            Case vsCMAccess.vsCMAccessProject : Return "public private: "
            Case vsCMAccess.vsCMAccessProtected : Return "protected: "
            Case vsCMAccess.vsCMAccessProjectOrProtected : Return "public protected: "
            Case Else : Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Attribute block for the member itself. Parameters pass their own lists to FormatAttributes
    ''' directly.
    ''' </summary>
    Private Function GetAttributes() As String 'GetAttributesCpp
        Return Me.FormatAttributes(Me._codeMember.Attributes)
    End Function

    ''' <summary>
    ''' Writes each attribute as "[target: Name(args)]" followed by $EOL$, so every attribute sits
    ''' on its own line. A trailing "Attribute" (9 characters) is cut, so "ObsoleteAttribute"
    ''' becomes "[Obsolete(...)]". The result is empty for a Nothing or empty list, when
    ''' removeAttributes is set, or if any step throws, so one bad attribute drops the whole block.
    ''' </summary>
    Private Function FormatAttributes(ByVal attributes As System.Collections.Generic.List(Of AttributeInfo)) As String 'GetAttributesCpp
        If Not attributes Is Nothing AndAlso attributes.Count <> 0 AndAlso Not Me._projectProfile.removeAttributes Then
            Try
                Dim attrName As String
                Dim builder As New System.Text.StringBuilder()
                For Each attrInfo As AttributeInfo In attributes
                    attrName = attrInfo.Name

                    ' Substring length minus 9 removes exactly the word "Attribute".
                    If attrName.EndsWith("Attribute") Then attrName = attrName.Substring(0, attrName.Length - 9)
                    builder.Append("[")
                    If attrInfo.Target.Length > 0 Then
                        builder.Append(attrInfo.Target)
                        builder.Append(": ")
                    End If
                    builder.Append(attrName)
                    builder.Append("(")
                    ' Dollar signs in argument text are doubled, as in FormatConstantValue.
                    builder.Append(attrInfo.Value.Replace("$", "$$"))
                    builder.Append(")]")
                    builder.Append("$EOL$")
                Next
                Return builder.ToString()
            Catch
                Return String.Empty
            End Try
        End If
        Return String.Empty
    End Function

#End Region

#Region " ITextSource Members "

    ''' <summary>
    ''' Full declaration text used for the syntax section. AutoRefresh is saved, turned off and
    ''' restored around rendering. Select Case True runs the first TypeOf test that matches, so the
    ''' order of these cases decides the result for a member that passes more than one test. Enums,
    ''' namespaces and unmatched kinds yield an empty string.
    ''' </summary>
    Friend Function GetDeclaration() As String Implements ITextSource.GetDeclaration
        Dim result As String = String.Empty
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Select Case True
            Case TypeOf Me._codeMember Is MethodMember
                result = Me.GetMethodSyntax()

            Case TypeOf Me._codeMember Is PropertyDocumenter
                result = Me.GetPropertySyntax()

            Case TypeOf Me._codeMember Is EventMember
                result = Me.GetEventSyntax()

            Case TypeOf Me._codeMember Is DelegateMember
                result = Me.GetDelegateSyntax()

            Case TypeOf Me._codeMember Is MethodDocumentation
                result = Me.GetDeclareSyntax()

            Case TypeOf Me._codeMember Is FieldDocElement
                result = Me.GetFieldSyntax()

            Case TypeOf Me._codeMember Is VariableElement
                result = Me.GetVariableSyntax()

            Case TypeOf Me._codeMember Is EnumDocElement
                result = String.Empty

            Case TypeOf Me._codeMember Is StructureDocElement
                result = Me.GetStructureSyntax()

            Case TypeOf Me._codeMember Is ClassElement
                result = Me.GetClassSyntax()

            Case TypeOf Me._codeMember Is InterfaceElement
                result = Me.GetInterfaceSyntax()

            Case TypeOf Me._codeMember Is NamespaceDocElement
                result = String.Empty
        End Select
        HelpSettings.AutoRefresh = savedAutoRefresh
        Return result
    End Function

    ''' <summary>
    ''' Short title text, produced only for methods, properties and events. Every other kind returns
    ''' an empty string. AutoRefresh is handled the same way as in GetDeclaration.
    ''' </summary>
    Friend Function GetTitleText() As String Implements ITextSource.GetTitleText
        Dim result As String = String.Empty
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False
        Select Case True
            Case TypeOf Me._codeMember Is MethodMember
                result = Me.GetMethodTitle()

            Case TypeOf Me._codeMember Is PropertyDocumenter
                result = Me.GetPropertyTitle()

            Case TypeOf Me._codeMember Is EventMember
                result = Me.GetEventTitle()

            Case Else
                result = String.Empty
        End Select
        HelpSettings.AutoRefresh = savedAutoRefresh
        Return result
    End Function

#End Region


#Region " Private functions "

    ''' <summary>
    ''' Renders an external (Declare) function. For Visual Basic sources it first writes a DllImport
    ''' attribute that takes the library name, a CharSet only for the Ansi or Unicode modes, and an
    ''' EntryPoint only when an alias is set. The declaration itself is always static extern. The
    ''' return type is linked directly rather than through GetTypeString, so TypeNameMap and generic
    ''' arguments are not consulted. Example: library "mylib" with Ansi and no alias gives
    ''' [DllImport("mylib", CharSet = Ansi)]$EOL$ and then the declaration.
    ''' </summary>
    Private Function GetDeclareSyntax() As String 'GetFunctionStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As MethodDocumentation = CType(Me._codeMember, MethodDocumentation)
        builder.Append(Me.GetAttributes)
        If memberToRender.IsVisualBasic Then
            builder.Append("[DllImport(""")
            builder.Append(memberToRender.Library)
            builder.Append("""")
            Select Case memberToRender.TextConversion
                Case MethodDocumentation.TextConversionMode.Ansi
                    builder.Append(", CharSet = Ansi")

                Case MethodDocumentation.TextConversionMode.Unicode
                    builder.Append(", CharSet = Unicode")

            End Select

            If memberToRender.Alias.Length > 0 Then 'Alias
                builder.Append(", EntryPoint = """)
                builder.Append(memberToRender.Alias)
                builder.Append("""")
            End If
            builder.Append(")]$EOL$")
        End If

        builder.Append(Me.GetMemberAccessModifier)

        ' The "static" keyword is written unconditionally here, unlike GetMethodSyntax, which
        ' checks IsShared or IsModule first.
        builder.Append("static ")

        If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
        If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
        builder.Append("extern ")
        Dim reference As New Zalnolor.VSdocman.DocReference(Me._codeMember.Repository)
        reference.Label = ToCppTypeName((memberToRender.ReturnTypeParameter.TypeRef.ShortName))
        reference.CrefName = "T:" & (memberToRender.ReturnTypeParameter.TypeRef.FullName)
        builder.Append((Me._textConverter.ConvertItem(reference)))
        ' ReferenceKind is a TriState, so any value other than False, including an undetermined
        ' one, adds the managed pointer " __gc*".
        If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
            builder.Append(" __gc*")
        End If

        builder.Append(" ")
        builder.Append(memberToRender.PureName)
        builder.Append("(")
        builder.Append(Me.GetParametersSyntax)
        builder.Append(")")
        ' The return type's array suffix follows the closing parenthesis, so an Integer() return
        ' renders as "int Name(...) __gc[]".
        builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        If memberToRender.IsMustOverride Then builder.Append(" = 0")
        builder.Append(";")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Renders a delegate as a "__delegate" declaration. The generic header always ends in $EOL$,
    ''' so a non-generic delegate still starts with one line marker. The return type, pointer and
    ''' array suffix follow the same rules as methods.
    ''' </summary>
    Private Function GetDelegateSyntax() As String 'GetDelegateStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As DelegateMember = CType(Me._codeMember, DelegateMember)
        builder.Append(Me.GetAttributes)

        builder.Append(Me.GetGenericHeader)

        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("__delegate ")
        builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))
        If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
            builder.Append(" __gc*")
        End If

        builder.Append(" ")
        builder.Append(memberToRender.PureName)
        builder.Append("(")
        builder.Append(Me.GetParametersSyntax)
        builder.Append(")")
        builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        If memberToRender.IsMustOverride Then builder.Append(" = 0")
        builder.Append(";")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Visual Basic events have no declared delegate type here. The event is typed as a synthesized
    ''' "NameEventHandler __gc*", and a second line declares that delegate with the event's
    ''' parameter list. For example, event Changed becomes "__event ChangedEventHandler __gc*
    ''' Changed;" plus "__delegate void ChangedEventHandler(...)". Other languages use the event's
    ''' own type.
    ''' </summary>
    Private Function GetEventSyntax() As String 'GetEventStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As EventMember = CType(Me._codeMember, EventMember)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("__event ")
        If memberToRender.IsVisualBasic Then
            builder.Append(memberToRender.PureName)
            builder.Append("EventHandler __gc* ")
        Else
            builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))
            builder.Append(" ")
        End If
        builder.Append(memberToRender.PureName)
        builder.Append(";")

        If memberToRender.IsVisualBasic Then
            builder.Append("$EOL$")
            builder.Append("__delegate void ")
            builder.Append(memberToRender.PureName)
            builder.Append("EventHandler(")
            builder.Append(GetParametersSyntax())
            builder.Append(")")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Plain-text counterpart of GetEventSyntax. It has no attributes, no links and no delegate
    ''' line, and the synthesized handler type uses "*" instead of " __gc*".
    ''' </summary>
    Private Function GetEventTitle() As String 'GetEventDeclarationStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As EventMember = CType(Me._codeMember, EventMember)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("__event ")
        If memberToRender.IsVisualBasic Then
            builder.Append(memberToRender.PureName)
            builder.Append("EventHandler* ")
        Else
            builder.Append(ToCppTypeName((memberToRender.ReturnTypeParameter.TypeRef.ShortName)))
            builder.Append(" ")
        End If
        builder.Append(memberToRender.PureName)
        builder.Append(";")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Renders a property as up to two accessor lines: a getter "Type get_Name(params)" and a
    ''' setter "void set_Name(params, value)", separated by $EOL$ when both exist. The setter's
    ''' value parameter is typed from the property's type and has no name. Static, sealed and
    ''' virtual follow the same flags on both lines.
    ''' </summary>
    Private Function GetPropertySyntax() As String 'GetPropertyStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim paramList As String = Nothing
        Dim memberToRender As PropertyDocumenter = CType(Me._codeMember, PropertyDocumenter)
        builder.Append(Me.GetAttributes())
        Dim hasGetterText As Boolean = False
        If memberToRender.HasGetter Then 'CanGet
            builder.Append(Me.GetMemberAccessModifier())
            If memberToRender.IsShared Then
                builder.Append("static ")
            ElseIf Me._codeMember.IsModule Then
                builder.Append("static ")
            End If
            If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
            If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
            builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append(" __gc*")
            End If

            builder.Append(" get_")
            builder.Append(memberToRender.PureName)
            builder.Append("(")
            ' The parameter list is kept so the setter can reuse it without building it again.
            paramList = Me.GetParametersSyntax
            builder.Append(paramList)
            builder.Append(")")
            builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
            If memberToRender.IsMustOverride Then builder.Append(" = 0")
            hasGetterText = True
        End If
        If memberToRender.HasSetter Then 'CanSet
            If hasGetterText Then builder.Append("$EOL$")
            builder.Append(Me.GetMemberAccessModifier())
            If memberToRender.IsShared Then
                builder.Append("static ")
            ElseIf Me._codeMember.IsModule Then
                builder.Append("static ")
            End If
            If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
            If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
            builder.Append("void set_")
            builder.Append(memberToRender.PureName)
            builder.Append("(")
            ' If there is no getter, the list is built here. Only GetParametersSyntax output is
            ' expected in paramList.
            If paramList Is Nothing Then paramList = Me.GetParametersSyntax
            If paramList.Length > 0 Then
                ' A non-empty GetParametersSyntax result always ends with the 5-character "$EOL$".
                ' Cutting it lets the comma and the value parameter continue the same list.
                ' Example: "$EOL$   <int> $i$index$ii$$EOL$" becomes "$EOL$   <int> $i$index$ii$",
                ' and the text continues with ",$EOL$   <type>$EOL$)".
                builder.Append(paramList.Substring(0, paramList.Length - 5))
                builder.Append(",")
            End If
            builder.Append("$EOL$   ")
            builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append(" __gc*")
            End If
            builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
            builder.Append("$EOL$)")
            If memberToRender.IsMustOverride Then builder.Append(" = 0")
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Title form of the property. It uses plain C++ type names with "*" for references and
    ''' bracket-only array suffixes. GetParametersTitle has no trailing marker, so its list is
    ''' appended whole before the comma and the value type.
    ''' </summary>
    Private Function GetPropertyTitle() As String 'GetPropertyStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim paramList As String = Nothing
        Dim memberToRender As PropertyDocumenter = CType(Me._codeMember, PropertyDocumenter)
        Dim hasGetterText As Boolean = False
        If memberToRender.HasGetter Then 'CanGet
            builder.Append(Me.GetMemberAccessModifier())
            If memberToRender.IsShared Then
                builder.Append("static ")
            ElseIf Me._codeMember.IsModule Then
                builder.Append("static ")
            End If
            If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
            If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
            builder.Append(ToCppTypeName(memberToRender.ReturnTypeParameter.TypeRef.ShortName))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append("*")
            End If

            builder.Append(" get_")
            builder.Append(memberToRender.PureName)
            builder.Append("(")
            paramList = Me.GetParametersTitle
            builder.Append(paramList)
            builder.Append(")")
            builder.Append(FormatArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
            If memberToRender.IsMustOverride Then builder.Append(" = 0")
            hasGetterText = True
        End If
        If memberToRender.HasSetter Then 'CanSet
            If hasGetterText Then builder.Append("$EOL$")
            builder.Append(Me.GetMemberAccessModifier())
            If memberToRender.IsShared Then
                builder.Append("static ")
            ElseIf Me._codeMember.IsModule Then
                builder.Append("static ")
            End If
            If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
            If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
            builder.Append("void set_")
            builder.Append(memberToRender.PureName)
            builder.Append("(")
            If paramList Is Nothing Then paramList = Me.GetParametersTitle
            If paramList.Length > 0 Then
                builder.Append(paramList)
                builder.Append(",")
            End If
            builder.Append(ToCppTypeName(memberToRender.ReturnTypeParameter.TypeRef.ShortName))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append("*")
            End If
            builder.Append(FormatArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
            builder.Append(")")
            If memberToRender.IsMustOverride Then builder.Append(" = 0")
        End If
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Renders a method declaration: attributes, generic header, access label,
    ''' static/__sealed/virtual keywords, return type and name, then parameters. A constructor
    ''' writes the parent type's name in place of a return type and its own name. Module members are
    ''' static even when IsShared is False. MustOverride adds both "virtual" and " = 0".
    ''' </summary>
    Private Function GetMethodSyntax() As String 'GetMethodStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)
        builder.Append(Me.GetAttributes)

        builder.Append(Me.GetGenericHeader)

        builder.Append(Me.GetMemberAccessModifier)
        If memberToRender.IsShared Then
            builder.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            builder.Append("static ")
        End If
        If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
        If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
        If memberToRender.FunctionKind <> vsCMFunction.vsCMFunctionConstructor Then
            builder.Append((Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef)))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append(" __gc*")
            End If
            builder.Append(" ")
            builder.Append(memberToRender.PureName)
        Else
            builder.Append(memberToRender.ParentName)
        End If

        builder.Append("(")
        builder.Append(Me.GetParametersSyntax)
        builder.Append(")")
        ' The array suffix of the return type goes after the parameter list, matching the other
        ' renderers.
        builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        If memberToRender.IsMustOverride Then builder.Append(" = 0")
        builder.Append(";")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Title form of a method. It carries only the "generic&lt;...&gt;" prefix, with no constraints
    ''' and no trailing $EOL$, and uses unlinked C++ type names with "*" pointers.
    ''' </summary>
    Private Function GetMethodTitle() As String 'GetMethodStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)
        builder.Append(Me.GetGenericParameters())

        builder.Append(Me.GetMemberAccessModifier())

        If memberToRender.IsShared Then
            builder.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            builder.Append("static ")
        End If
        If memberToRender.IsNotOverridable Then builder.Append("__sealed ")
        If memberToRender.IsOverridable Or memberToRender.IsMustOverride Then builder.Append("virtual ")
        If memberToRender.FunctionKind <> vsCMFunction.vsCMFunctionConstructor Then
            builder.Append((ToCppTypeName(memberToRender.ReturnTypeParameter.TypeRef.ShortName)))
            If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                builder.Append("*")
            End If
            builder.Append(" ")
            builder.Append(memberToRender.PureName)
        Else
            builder.Append(memberToRender.ParentName)
        End If

        builder.Append("(")
        builder.Append(Me.GetParametersTitle)
        builder.Append(")")
        builder.Append(FormatArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        If memberToRender.IsMustOverride Then builder.Append(" = 0")
        builder.Append(";")
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Builds the declaration parameter list with each parameter on its own line, indented three
    ''' spaces. The comma comes before the next $EOL$, and a final $EOL$ puts the closing
    ''' parenthesis on its own line. Example for (a As Integer, ByRef b() As Integer): "$EOL$
    ''' &lt;int&gt; $i$a$ii$,$EOL$   &lt;int&gt;&amp; $i$b$ii$ __gc[]$EOL$", where &lt;int&gt; is
    ''' the converter's link text. With no parameters the result is empty, so the caller writes
    ''' "()".
    ''' </summary>
    Private Function GetParametersSyntax() As String 'GetParametersStringCpp
        If Me._codeMember.GetParamCollection().Count > 0 Then
            Dim builder As New System.Text.StringBuilder
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In Me._codeMember.GetParamCollection()
                If Not isFirst Then builder.Append(",")
                isFirst = False
                builder.Append("$EOL$")
                builder.Append("   ")

                ' Parameter attributes go through the same formatter as member attributes. Since
                ' each attribute ends in $EOL$, the extra indent realigns the type under them.
                Dim attributesText As String = Me.FormatAttributes(param.Attributes)
                If attributesText.Length > 0 Then
                    builder.Append(attributesText)
                    builder.Append("   ")
                End If

                If param.IsParamArray Then builder.Append("[ParamArray] ")
                builder.Append(Me.GetTypeString(param.TypeRef))
                If param.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                    builder.Append(" __gc*")
                End If
                ' ByRef parameters become C++ references by appending "&" after the type and any
                ' pointer.
                If Not param.IsByVal Then builder.Append("&")

                builder.Append(" $i$")
                builder.Append(param.Name)
                builder.Append("$ii$")
                ' A ParamArray parameter always gets " __gc[]" in place of its own suffix, so its
                ' array shape appears once.
                If Not param.IsParamArray Then
                    builder.Append(FormatManagedArraySuffix((param.TypeRef.ArraySuffix)))
                Else
                    builder.Append(" __gc[]")
                End If
            Next
            builder.Append("$EOL$")
            Return builder.ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Single-line title form of the parameter list. It gives types only, separated by ", ", with
    ''' no names, attributes or markers. A ParamArray gets "[]".
    ''' </summary>
    Private Function GetParametersTitle() As String 'GetParametersStringCpp
        If Me._codeMember.GetParamCollection().Count > 0 Then
            Dim builder As New System.Text.StringBuilder
            Dim isFirst As Boolean = True
            For Each param As ParamInfo In Me._codeMember.GetParamCollection()

                If Not isFirst Then builder.Append(", ")
                isFirst = False
                If param.IsParamArray Then builder.Append("[ParamArray] ")
                builder.Append(ToCppTypeName(param.TypeRef.ShortName))
                If param.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
                    builder.Append("*")
                End If
                If Not param.IsByVal Then builder.Append("&")
                If param.IsParamArray Then
                    builder.Append("[]")
                Else
                    builder.Append(FormatArrayBrackets(param.TypeRef.ArraySuffix))
                End If
            Next
            Return builder.ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Renders a field as a "const" declaration with an optional initializer from
    ''' FormatConstantValue. For example, InitExpression "True" adds " = true" before the semicolon.
    ''' An empty InitExpression writes no initializer.
    ''' </summary>
    Private Function GetFieldSyntax() As String 'GetFieldStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As FieldDocElement = CType(Me._codeMember, FieldDocElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        builder.Append("const ")

        builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))

        If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
            builder.Append(" __gc*")
        End If

        builder.Append(" ")
        builder.Append(memberToRender.PureName)
        builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        If memberToRender.InitExpression.Length <> 0 Then
            builder.Append(" = ")
            builder.Append(FormatConstantValue(memberToRender.InitExpression))
        End If
        builder.Append(";")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Renders a variable like a field but without "const" and without an initializer. It adds
    ''' "static" for shared or module members.
    ''' </summary>
    Private Function GetVariableSyntax() As String
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As VariableElement = CType(Me._codeMember, VariableElement)
        builder.Append(Me.GetAttributes)
        builder.Append(Me.GetMemberAccessModifier)
        If memberToRender.IsShared Then
            builder.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            builder.Append("static ")
        End If

        builder.Append(Me.GetTypeString(memberToRender.ReturnTypeParameter.TypeRef))
        If memberToRender.ReturnTypeParameter.TypeRef.ReferenceKind <> Zalnolor.VSdocman.TriState.False Then
            builder.Append(" __gc*")
        End If

        builder.Append(" ")
        builder.Append(memberToRender.PureName)
        builder.Append(FormatManagedArraySuffix(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        builder.Append(";")
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Renders a structure as "__value struct Name", followed by its implemented interfaces, each
    ''' as "public I" with ",$EOL$   " between them. No base type is written for structures.
    ''' </summary>
    Private Function GetStructureSyntax() As String 'GetStructureStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As StructureDocElement = CType(Me._codeMember, StructureDocElement)
        builder.Append(Me.GetAttributes)

        builder.Append(Me.GetGenericHeader)


        builder.Append(Me.GetTypeAccessModifier())

        builder.Append("__value struct ")
        builder.Append(Me._codeMember.PureName)
        If memberToRender.ImplementedInterfaces.Count > 0 Then
            builder.Append(" : ")
            Dim isFirst As Boolean = True
            For Each iface As TypeReference In memberToRender.ImplementedInterfaces
                If Not isFirst Then builder.Append(",$EOL$   ")
                isFirst = False
                builder.Append("public ")
                builder.Append(Me.GetTypeString(iface))
            Next
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Modules render as "__sealed __gc class Name" with no generic header, base type or
    ''' interfaces. Other classes may add "__abstract" or "__sealed", then the base type unless it
    ''' is System.Object, then the implemented interfaces. The isFirst flag spans the base and the
    ''' interface list, so only the first entry opens with " : ". Example: class Foo inheriting Bar
    ''' and implementing IX gives "__gc class Foo : public Bar,$EOL$   public IX".
    ''' </summary>
    Private Function GetClassSyntax() As String 'GetClassStringCpp
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As ClassElement = CType(Me._codeMember, ClassElement)
        If memberToRender.ElementKind = vsCMElement.vsCMElementModule Then
            builder.Append(Me.GetAttributes)

            builder.Append(Me.GetTypeAccessModifier())

            builder.Append("__sealed __gc class ")
            builder.Append(Me._codeMember.PureName)

        Else 'class 
            builder.Append(Me.GetAttributes)

            builder.Append(Me.GetGenericHeader)

            builder.Append(Me.GetTypeAccessModifier())

            builder.Append("__gc ")

            If memberToRender.IsAbstract Then builder.Append("__abstract ")
            If memberToRender.IsNotInheritable Then builder.Append("__sealed ")
            builder.Append("class ")
            builder.Append(Me._codeMember.PureName)
            Dim isFirst As Boolean = True
            'base type
            Dim base As String = memberToRender.BaseType.FullName
            ' The base is compared by full name, so only exactly "System.Object" is omitted.
            If Not base.Equals("System.Object") Then
                builder.Append(" : ")
                builder.Append("public ")
                builder.Append(Me.GetTypeString(memberToRender.BaseType))
                isFirst = False
            End If

            If memberToRender.ImplementedInterfaces.Count > 0 Then
                For Each element As TypeReference In memberToRender.ImplementedInterfaces
                    If Not isFirst Then
                        builder.Append(",$EOL$   ")
                    Else
                        builder.Append(" : ")
                    End If
                    isFirst = False

                    builder.Append("public ")
                    builder.Append(Me.GetTypeString(element))
                Next
            End If
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Renders an interface as "__gc __interface Name", listing inherited interfaces with the same
    ''' separator rules as structures.
    ''' </summary>
    Private Function GetInterfaceSyntax() As String 'GetInterfaceString
        Dim builder As New System.Text.StringBuilder
        Dim memberToRender As InterfaceElement = CType(Me._codeMember, InterfaceElement)
        builder.Append(Me.GetAttributes)

        builder.Append(Me.GetGenericHeader)

        builder.Append(Me.GetTypeAccessModifier())

        builder.Append("__gc __interface ")
        builder.Append(Me._codeMember.PureName)

        If memberToRender.GetInherits().Count > 0 Then
            builder.Append(" : ")
            Dim isFirst As Boolean = True
            For Each iface As TypeReference In memberToRender.GetInherits()
                If Not isFirst Then builder.Append(",$EOL$   ")
                isFirst = False
                builder.Append("public ")
                builder.Append(Me.GetTypeString(iface))
            Next
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Type-name rendering for declarations. If the full name is a key of the member's TypeNameMap,
    ''' the full name is written as-is, unlinked and not converted to C++. Otherwise it becomes a
    ''' link whose label is the C++ name and whose cref is "T:" plus the full name. Generic
    ''' arguments are rendered recursively, each followed by its own managed array suffix. For
    ''' example, a list of Integer() becomes "&lt;List&gt;&lt;&lt;int&gt; __gc[]&gt;" in link form.
    ''' </summary>
    Private Function GetTypeString(ByVal typeRef As TypeReference) As String 'GetTypeString
        Dim builder As New System.Text.StringBuilder
        Dim mappedName As String = Nothing

        ' mappedName only receives the lookup result. The type's own FullName is what gets
        ' written.
        If Not Me._codeMember.TypeNameMap.TryGetValue(typeRef.FullName, mappedName) Then
            Dim reference As New Zalnolor.VSdocman.DocReference(Me._codeMember.Repository)
            reference.Label = ToCppTypeName((typeRef.ShortName))
            reference.CrefName = "T:" & (typeRef.FullName)
            builder.Append((Me._textConverter.ConvertItem(reference)))
        Else
            builder.Append(typeRef.FullName)
        End If

        If typeRef.IsGeneric Then 'is generic
            builder.Append("<")
            Dim isFirst As Boolean = True
            For Each typeArg As TypeReference In typeRef.TypeArguments
                If Not isFirst Then builder.Append(", ")
                isFirst = False
                ' Recursion handles nested generics such as a dictionary of lists, one level per
                ' argument.
                builder.Append(Me.GetTypeString(typeArg))
                builder.Append((FormatManagedArraySuffix(typeArg.ArraySuffix)))
            Next
            builder.Append(">")
        End If
        Return builder.ToString
    End Function

    ''' <summary>
    ''' Combined "generic&lt;...&gt;" prefix and "where" clauses, always closed by $EOL$, so a
    ''' non-generic member contributes a single line marker.
    ''' </summary>
    Private Function GetGenericHeader() As String
        Return Me.GetGenericParameters() & Me.GetTypeConstraints() & "$EOL$"
    End Function

    ''' <summary>
    ''' Writes one "$EOL$where T : ..." clause for each type parameter that has constraints. Class,
    ''' Structure and New map to "ref class", "value class" and "gcnew()". Any other constraint is
    ''' treated as a type and rendered through GetTypeString. Example: T constrained to Class and
    ''' New gives "$EOL$where T : ref class, gcnew()".
    ''' </summary>
    Private Function GetTypeConstraints() As String
        Dim matchValue As Boolean = True
        If Me._codeMember.GetTypeParamCollection().Count > 0 Then
            Dim builder As New System.Text.StringBuilder
            For Each typeParam As ITypeParameter In Me._codeMember.GetTypeParamCollection()
                If typeParam.Constraints.Count > 0 Then
                    builder.Append("$EOL$")
                    builder.Append("where ")
                    builder.Append(typeParam.Name)
                    builder.Append(" : ")

                    Dim isFirst As Boolean = True
                    For Each constraint As ParamInfo In typeParam.Constraints
                        If Not isFirst Then builder.Append(", ")
                        isFirst = False
                        Dim isMatch As Boolean = True
                        Select Case True
                            Case constraint.Name.Equals("Class")
                                builder.Append("ref class")

                            Case matchValue = constraint.Name.Equals("Structure")
                                builder.Append("value class")

                            Case constraint.Name.Equals("New")
                                builder.Append("gcnew()")

                            Case Else
                                builder.Append(Me.GetTypeString(constraint.TypeRef))
                        End Select

                    Next
                End If
            Next
            Return builder.ToString

        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Lists the member's type parameters as "generic&lt;typename T, typename U&gt;". IsGeneric
    ''' decides whether anything is written, and the names come from GetTypeParamCollection in
    ''' order.
    ''' </summary>
    Private Function GetGenericParameters() As String 'GetTypeParametersCpp
        'generic<typename ...>
        If Me._codeMember.IsGeneric Then
            Dim isFirst As Boolean = True
            Dim builder As New System.Text.StringBuilder("generic<")
            For Each typeParam As ITypeParameter In Me._codeMember.GetTypeParamCollection()
                If Not isFirst Then builder.Append(", ")
                isFirst = False
                builder.Append("typename ")
                builder.Append(typeParam.Name)
            Next
            builder.Append(">")
            Return builder.ToString
        Else
            Return String.Empty
        End If
    End Function

#End Region

End Class
