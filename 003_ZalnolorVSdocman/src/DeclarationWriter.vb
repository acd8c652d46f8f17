' Renders C#-style declaration text and short title text for one documented code element, which is
' passed in as a CodeMember2. GetDeclaration and GetTitleText check the element's runtime type and
' call the matching Render method. Each Render method builds its string in a StringBuilder from
' attributes, modifiers, type references, parameters and type constraints. Type names go through
' MapVbTypeToCSharp, and FormatTypeReference turns them into links through the repository's text
' converter. The output contains $EOL$, $i$ and $ii$ markers, and literal dollar signs in user
' text are doubled. HelpSettings.AutoRefresh is turned off while rendering and then set back to
' its saved value.
Imports Zalnolor.VSdocman.Settings
Imports System.Text

''' <summary>
''' Implements ITextSource through GetDeclaration and GetTitleText. All of its state is read once in
''' the constructor, so one instance renders only the member it was created for.
''' </summary>
Friend Class DeclarationWriter
    Implements ITextSource
#Region "Fields"
    ''' <summary>
    ''' Code member related to this renderer.
    ''' </summary>
    Private ReadOnly _codeMember As CodeMember2
    ''' <summary>
    ''' Documentation <see cref="ProjectProfile"/>.
    ''' </summary>
    Private ReadOnly _projectSettings As ProjectProfile
    ''' <summary>
    ''' Converter which creates links from XML comments.
    ''' </summary>
    Private ReadOnly _textConverter As ITextConverter
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Reads ProjectSettings and Repository from codeMember straight away, so codeMember must not
    ''' be Nothing. Every later method works on these three cached fields.
    ''' </summary>
    Public Sub New(ByVal codeMember As CodeMember2)
        Me._codeMember = codeMember
        Me._projectSettings = codeMember.ProjectSettings
        Me._textConverter = Me._codeMember.Repository.TextConverter
    End Sub
#End Region

#Region "Static member functions"
    ''' <summary>
    ''' Converts the VB.NET type to C#.
    ''' </summary>
    ''' <param name="vbType">VB.NET type to convert.</param>
    ''' <returns>C# type.</returns>
    Friend Shared Function MapVbTypeToCSharp(ByVal vbType As String) As String
        ' Every branch assigns this value, including Case Else, so an empty result only comes back
        ' for an empty input.
        Dim tyeName As String = String.Empty

        ' The input is compared as a whole string. Integer types accept both the VB keyword and
        ' the CLR short name, so "Integer" and "Int32" both give "int". A name that is not listed,
        ' such as a user type, passes through unchanged.
        Select Case vbType
            ' Type integer alias
            Case "Integer", "Int32"
                tyeName = "int"

                ' Type short integer alias
            Case "Short", "Int16"
                tyeName = "short"

                ' Type 64-bit integer alias
            Case "Long", "Int64"
                tyeName = "long"

                ' Type decimal alias
            Case "Decimal"
                tyeName = "decimal"

                ' Type string alias
            Case "String", "Byte", "Char", "Double"
                ' These four VB names differ from the C# keywords only in letter case, so
                ' lower-casing gives the keyword: "Byte" becomes "byte" and "Double" becomes
                ' "double".
                tyeName = vbType.ToLower()

                ' Type date/time alias
            Case "Date"
                ' C# has no keyword for dates, so the framework type name is used instead.
                tyeName = "DateTime"

                ' Type logical alias
            Case "Boolean"
                tyeName = "bool"

                ' Type float alias
            Case "Single"
                tyeName = "float"

                ' Generic type alias
            Case "Object"
                tyeName = "object"

                ' Generic void
            Case "Void"
                tyeName = "void"

            ' Any other name is treated as already valid in C#, for example "List" or a fully
            ' qualified name.
            Case Else
                ' The value is not VB.NET type; just set the value as the type
                tyeName = vbType
        End Select
        Return tyeName
    End Function

    ''' <summary>
    ''' Converts the VB.NET array to C#.
    ''' </summary>
    ''' <param name="vbArray">VB.NET array to convert.</param>
    ''' <returns>C# array.</returns>
    Friend Shared Function ConvertArrayBrackets(ByVal vbArray As String) As String
        ' Array "( )" brackets replace with brackets "[ ]"
        vbArray = vbArray.Replace("(", "[")
        ' Every parenthesis is replaced, wherever it is. So "()" becomes "[]", "(,)" becomes "[,]"
        ' and "()()" becomes "[][]". An empty suffix stays empty.
        vbArray = vbArray.Replace(")", "]")

        Return vbArray
    End Function

    ''' <summary>
    ''' Turns the text of a VB constant initializer into C# literal form, for example " True " gives
    ''' "true" and "Nothing" gives "null". A VB string literal such as "a$b" (with its quotes)
    ''' becomes @"a$$b". A C# verbatim string escapes quotes by doubling them, just as VB does, so
    ''' adding @ keeps the quoted text valid. Numbers and other expressions come back trimmed but
    ''' otherwise unchanged.
    ''' </summary>
    Friend Shared Function FormatConstantValue(ByVal value As String) As String
        Dim cstring As String
        ' If value is Nothing, Trim throws and the Catch returns Nothing. Any other failure
        ' returns the text as far as it had been processed.
        Try
            ' Strip white spaces
            value = value.Trim()

            ' Constants
            value = value.Replace("$", "$$")
            ' The keyword comparisons run after dollar signs are doubled. That has no effect on
            ' them, because none of the keywords contains a dollar sign.
            Select Case value
                Case "False"
                    Return "false"

                Case "True"
                    Return "true"

                Case "Nothing"
                    Return "null"

                Case Else
                    ' Test if the assigned value reords to string
                    If value.StartsWith("""") Then
                        ' Only values that start with a quote get the @ prefix. An expression such
                        ' as "a" & "b" therefore also gets it, because only the first character is
                        ' checked.
                        cstring = "@" & value
                        Return cstring
                    End If
            End Select

            Return value
        Catch
            Return value
        End Try
    End Function
#End Region

#Region "Language-independent member functions"
    ''' <summary>
    ''' Returns the access type string (like 'public').
    ''' </summary>
    ''' <returns>
    ''' The access string separated by the space, or <see cref="String.Empty"/> string
    ''' in case of interface.
    ''' </returns>
    Private Function GetAccessString() As String
        ' If reading ParentKind throws, the exception is swallowed and the member is treated as
        ' not belonging to an interface. Interface members get no access keyword, because C#
        ' interface member declarations normally carry none.
        Try
            If Me._codeMember.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch
        End Try

        ' Each keyword ends with a space so callers can append the next modifier directly.
        ' ProjectOrProtected gives "internal protected ". Any other access value gives an empty
        ' string.
        Select Case Me._codeMember.Accessibility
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
    ''' Returns the access type string (like 'public').
    ''' </summary>
    ''' <returns>
    ''' The access string separated by the space, or <see cref="String.Empty"/> string
    ''' in case of interface.
    ''' </returns>
    Private Function GetAccessString(ByVal access As EnvDTE.vsCMAccess) As String
        ' Same mapping as the overload above, but for an access value passed in. It is used for
        ' property accessors whose access level differs from the property's own. Inside an
        ' interface it still returns empty.
        Try
            If Me._codeMember.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                Return String.Empty
            End If
        Catch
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

    ''' <summary>
    ''' Returns the attributes as one string.
    ''' </summary>
    ''' <returns>
    ''' The attributes string separated by the NewLine, or empty string if there are no attributes.
    ''' </returns>
    Private Function GetAttributesText() As String
        ' Keeps every attribute. Only the method and operator renderers pass True, and only for
        ' extension methods.
        Return Me.GetAttributesText(False)
    End Function

    ''' <summary>
    ''' Returns the attributes as one string.
    ''' </summary>
    ''' <returns>
    ''' The attributes string separated by the NewLine, or empty string if there are no attributes.
    ''' </returns>
    Private Function GetAttributesText(ByVal skipExtensionAttribute As Boolean) As String
        ' Formats the member's own attribute list. RenderParameters calls FormatAttributes
        ' directly with each parameter's list.
        Return Me.FormatAttributes(Me._codeMember.Attributes, skipExtensionAttribute)
    End Function

    Private Function FormatAttributes(ByVal attributes As List(Of AttributeInfo), ByVal skipExtensionAttribute As Boolean) As String
        ' Returns empty when the list is Nothing or empty, or when the project setting
        ' removeAttributes is on.
        If Not attributes Is Nothing AndAlso attributes.Count <> 0 AndAlso Not Me._projectSettings.removeAttributes Then
            Try
                Dim stringBuilder As StringBuilder = New StringBuilder()

                Dim attribute As AttributeInfo
                For Each attribute In attributes
                    ' For extension methods, ExtensionAttribute is left out because the rendered
                    ' first parameter already carries the "this" modifier.
                    If skipExtensionAttribute AndAlso attribute.FullName.Equals("System.Runtime.CompilerServices.ExtensionAttribute") Then
                        Continue For
                    End If
                    Dim value As String = attribute.Name
                    If value.EndsWith("Attribute") Then
                        ' 9 is the length of "Attribute", so "ObsoleteAttribute" becomes
                        ' "Obsolete". A name that is exactly "Attribute" becomes empty.
                        value = value.Substring(0, value.Length - 9)
                    End If
                    stringBuilder.Append("[")
                    ' When a target is set, it is written before the name, for example a target
                    ' "return" gives "[return: Name(args)]".
                    If attribute.Target.Length > 0 Then
                        stringBuilder.Append(attribute.Target)
                        stringBuilder.Append(": ")
                    End If
                    stringBuilder.Append(value)
                    ' Parentheses are always written, even when there are no arguments, so an
                    ' attribute with an empty Value gives "[Serializable()]".
                    stringBuilder.Append("(")
                    stringBuilder.Append(attribute.Value.Replace("$", "$$"))
                    stringBuilder.Append(")]")
                    ' Each attribute ends with the $EOL$ marker rather than a real line break. The
                    ' declaration text written after it therefore starts on its own line.
                    stringBuilder.Append("$EOL$")
                Next

                Return stringBuilder.ToString()
            Catch
                ' Any exception while formatting drops every attribute of this list, not just the
                ' one that failed.
                Return String.Empty
            End Try
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns the attributes as one string.
    ''' </summary>
    ''' <returns>
    ''' The attributes string separated by the NewLine, or empty string if there are no attributes.
    ''' </returns>
    Friend Function GetRawAttributesText() As String
        ' Unlike FormatAttributes, this ignores removeAttributes, keeps the "Attribute" suffix,
        ' leaves out targets, does not double dollar signs, and ends each line with a real
        ' vbNewLine. If Attributes is Nothing, the loop throws and the Catch returns an empty
        ' string.
        Try
            Dim stringBuilder As StringBuilder = New StringBuilder()

            Dim attribute As AttributeInfo
            For Each attribute In Me._codeMember.Attributes
                stringBuilder.Append("[")
                stringBuilder.Append(attribute.Name)
                stringBuilder.Append("(")
                stringBuilder.Append(attribute.Value)
                stringBuilder.Append(")]")
                stringBuilder.Append(vbNewLine)
            Next

            Return stringBuilder.ToString()
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns "new" if the declaration is 'shadows'.
    ''' </summary>
    ''' <returns>"new " or <see cref="String.Empty"/> string.</returns>
    Private Function GetShadowsText() As String
        ' The VB Shadows modifier corresponds to the C# "new" modifier.
        If Me._codeMember.IsShadows Then
            Return "new "
        End If
        Return String.Empty
    End Function
#End Region

#Region "Public member functions"
    ''' <summary>
    ''' Select Case True runs the first branch whose TypeOf test succeeds. The order of the branches
    ''' therefore decides which renderer handles a type that passes more than one test, for example
    ''' PropertyElement is checked before PropertyDocumenter. Enums, namespaces and any unmatched
    ''' type give an empty string.
    ''' </summary>
    Friend Function GetDeclaration() As String Implements ITextSource.GetDeclaration
        Dim codeSyntax As String = String.Empty

        ' Link auto-refresh stays off for the whole render. FormatTypeReference saves and restores
        ' the setting again inside this span, and each nested restore puts back False until this
        ' method restores the caller's value.
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False

        Select Case True
            Case TypeOf Me._codeMember Is OperatorMember
                codeSyntax = Me.RenderOperator()

            Case TypeOf Me._codeMember Is OperatorMethod
                codeSyntax = Me.RenderOperator()

            Case TypeOf Me._codeMember Is MethodMember
                codeSyntax = Me.RenderMethod()

            Case TypeOf Me._codeMember Is PropertyElement
                codeSyntax = Me.RenderPropertyLinks()

            Case TypeOf Me._codeMember Is PropertyDocumenter
                codeSyntax = Me.RenderProperty()

            Case TypeOf Me._codeMember Is EventMember
                codeSyntax = Me.RenderEvent()

            Case TypeOf Me._codeMember Is DelegateMember
                codeSyntax = Me.RenderDelegate()

            Case TypeOf Me._codeMember Is MethodDocumentation
                codeSyntax = Me.RenderDeclare()

            Case TypeOf Me._codeMember Is FieldDocElement
                codeSyntax = Me.RenderConstant()

            Case TypeOf Me._codeMember Is VariableElement
                codeSyntax = Me.RenderVariable()

            Case TypeOf Me._codeMember Is EnumDocElement
                codeSyntax = String.Empty

            Case TypeOf Me._codeMember Is StructureDocElement
                codeSyntax = Me.RenderStructure()

            Case TypeOf Me._codeMember Is ClassElement
                codeSyntax = Me.RenderClass()

            Case TypeOf Me._codeMember Is InterfaceElement
                codeSyntax = Me.RenderInterface()

            Case TypeOf Me._codeMember Is NamespaceDocElement
                codeSyntax = String.Empty

            Case Else
                Exit Select
        End Select

        ' Puts back the value saved above, so the setting is unchanged once the method returns
        ' normally.
        HelpSettings.AutoRefresh = savedAutoRefresh

        Return codeSyntax
    End Function

    ''' <summary>
    ''' Builds the short name used in titles: the name plus type parameters and parameter types for
    ''' methods and Declare statements, the name or this[types] for properties, the name for events,
    ''' and the raw Name for operators. Every other kind gives an empty string.
    ''' </summary>
    Friend Function GetTitleText() As String Implements ITextSource.GetTitleText
        Dim shortName As String = String.Empty

        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False

        Select Case True
            Case TypeOf Me._codeMember Is OperatorMember
                shortName = Me.RenderOperatorTitle()

            Case TypeOf Me._codeMember Is OperatorMethod
                shortName = Me.RenderOperatorTitle()

            Case TypeOf Me._codeMember Is MethodMember
                shortName = Me.RenderMethodTitle()

            Case TypeOf Me._codeMember Is PropertyDocumenter
                shortName = Me.RenderPropertyTitle()

            Case TypeOf Me._codeMember Is EventMember
                shortName = Me.RenderEventTitle()

            Case TypeOf Me._codeMember Is MethodDocumentation
                shortName = Me.RenderDeclareTitle()

            Case Else
                shortName = String.Empty
        End Select

        HelpSettings.AutoRefresh = savedAutoRefresh

        Return shortName
    End Function
#End Region

#Region "Language dependent method templates"
    ''' <summary>
    ''' Renders a VB Declare statement as a C# extern method. For VB members it first writes a
    ''' DllImport attribute built from Library, TextConversion and Alias. For example, library
    ''' "mylib" with Unicode conversion and alias "DoWorkW" gives [DllImport("mylib", CharSet =
    ''' CharSet.Unicode, EntryPoint = "DoWorkW")].
    ''' </summary>
    Private Function RenderDeclare() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As MethodDocumentation = CType(Me._codeMember, MethodDocumentation)

        sb.Append(Me.GetAttributesText())

        If memberToRender.IsVisualBasic Then
            sb.Append("[DllImport(""")
            sb.Append(memberToRender.Library)
            sb.Append("""")
            ' Any conversion mode other than Ansi or Unicode writes no CharSet argument.
            Select Case memberToRender.TextConversion
                Case MethodDocumentation.TextConversionMode.Ansi
                    sb.Append(", CharSet = CharSet.Ansi")
                Case MethodDocumentation.TextConversionMode.Unicode
                    sb.Append(", CharSet = CharSet.Unicode")
                Case Else
            End Select
            If memberToRender.Alias.Length > 0 Then
                sb.Append(", EntryPoint = """)
                sb.Append(memberToRender.Alias)
                sb.Append("""")
            End If
            sb.Append(")]$EOL$")
        End If

        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())
        ' "static" and "extern" are always written, because a C# platform-invoke method has to be
        ' declared static extern.
        sb.Append("static ")

        ' "sealed" is decided on its own. Of abstract, override and virtual, at most one is
        ' written, with abstract taking priority and then override.
        If memberToRender.IsNotOverridable Then
            sb.Append("sealed ")
        End If

        If memberToRender.IsMustOverride Then
            sb.Append("abstract ")
        ElseIf memberToRender.IsOverrides Then
            sb.Append("override ")
        ElseIf memberToRender.IsOverridable Then
            sb.Append("virtual ")
        End If

        sb.Append("extern ")

        ' The return-type link is built here directly rather than through FormatTypeReference. It
        ' therefore skips the TypeNameMap lookup and never writes generic arguments.
        Dim param As DocReference = New DocReference(memberToRender.Repository)
        param.Label = MapVbTypeToCSharp(memberToRender.ReturnTypeParameter.TypeRef.ShortName)
        param.CrefName = "T:" & memberToRender.ReturnTypeParameter.TypeRef.FullName
        sb.Append(Me._textConverter.ConvertItem(param))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        sb.Append(memberToRender.PureName)
        sb.Append("(")
        ' Passes False because a Declare statement cannot be an extension method, so no "this" is
        ' written.
        sb.Append(Me.RenderParameters(False))
        sb.Append(")")

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Gives, for example, "DoWork(int, ref string)": the name, then the type parameters, then the
    ''' types from RenderParameterTypes, with no parameter names.
    ''' </summary>
    Private Function RenderDeclareTitle() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim code As MethodDocumentation = CType(Me._codeMember, MethodDocumentation)
        sb.Append(code.PureName)
        sb.Append(Me.RenderTypeParameters())
        sb.Append("(")
        sb.Append(Me.RenderParameterTypes())
        sb.Append(")")
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders "delegate", the linked return type with its array brackets, the name, the type
    ''' parameters, the parameter list, and finally any where clauses.
    ''' </summary>
    Private Function RenderDelegate() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As DelegateMember = CType(Me._codeMember, DelegateMember)

        sb.Append(Me.GetAttributesText())
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())

        sb.Append("delegate ")
        sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        sb.Append(memberToRender.PureName)
        sb.Append(Me.RenderTypeParameters())
        sb.Append("(")
        sb.Append(Me.RenderParameters(False))
        sb.Append(")")
        sb.Append(Me.RenderTypeConstraints())

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A VB event declared with a parameter list is rendered as an event of the implied delegate
    ''' type NameEventHandler. The declaration of that delegate follows on the next line. For an
    ''' event Changed, the result reads "event ChangedEventHandler Changed", then $EOL$, then
    ''' "delegate void ChangedEventHandler(...)" with the event's parameters.
    ''' </summary>
    Private Function RenderEvent() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As EventMember = CType(Me._codeMember, EventMember)

        sb.Append(Me.GetAttributesText())
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())

        sb.Append("event ")
        ' For a non-VB event, the declared delegate type is rendered as a link.
        If Not memberToRender.IsVisualBasic Then
            ' Standard event
            sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
            sb.Append(" ")
        Else
            ' WithEvent member is defined as event of delegate type that is auto-generated in C#
            sb.Append(memberToRender.PureName & "EventHandler ")
        End If

        '-- Event name
        sb.Append(memberToRender.PureName)

        ' The delegate declaration reuses the event's own parameter list. It has no access
        ' modifier or attributes of its own.
        If memberToRender.IsVisualBasic Then
            ' Append EOI
            sb.Append("$EOL$")

            ' Append delegate
            sb.Append("delegate void ")
            sb.Append(memberToRender.PureName)
            sb.Append("EventHandler(")
            sb.Append(Me.RenderParameters())
            sb.Append(")")
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' The title is the event name only.
    ''' </summary>
    Private Function RenderEventTitle() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As EventMember = CType(Me._codeMember, EventMember)

        '-- Event name
        sb.Append(memberToRender.PureName)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders a property as an auto-property style declaration: attributes, modifiers, type, then
    ''' either the name or this[parameters], followed by the accessor list.
    ''' </summary>
    Private Function RenderProperty() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As PropertyDocumenter = CType(Me._codeMember, PropertyDocumenter)

        sb.Append(Me.GetAttributesText())
        ' A VB property with parameters becomes a C# indexer. The IndexerName attribute keeps the
        ' original VB name, because a C# indexer itself has no name.
        If (memberToRender.GetParamCollection().Count > 0) AndAlso memberToRender.IsVisualBasic Then
            sb.Append("[System.Runtime.CompilerServices.IndexerName(""")
            sb.Append(memberToRender.PureName)
            sb.Append(""")]")
            sb.Append("$EOL$")
        End If
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())
        ' Module members are shared in VB, so they also get "static". ElseIf makes sure "static"
        ' is written only once.
        If memberToRender.IsShared Then
            sb.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            sb.Append("static ")
        End If
        If memberToRender.IsNotOverridable Then
            sb.Append("sealed ")
        End If
        If memberToRender.IsMustOverride Then
            sb.Append("abstract ")
        ElseIf memberToRender.IsOverrides Then
            sb.Append("override ")
        ElseIf memberToRender.IsOverridable Then
            sb.Append("virtual ")
        End If

        sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        '-- This is the first property. If we don't have parameters, show the name only.
        If memberToRender.GetParamCollection().Count <= 0 Then
            '-- Property name
            sb.Append(memberToRender.PureName)
        Else
            ' Indexer parameters go inside square brackets in C#, not parentheses.
            sb.Append("this[")
            '-- Parameters
            sb.Append(Me.RenderParameters())
            sb.Append("]")
        End If

        ' Tracing the accessors: with both a getter and a setter this gives " {get; set;}", with
        ' only a getter " {get;}", and with neither, or both hidden, " {}".
        sb.Append(" {")

        Dim propertyCode As String
        Dim first As Boolean = False
        ' The first flag makes sure the separating space is added only when the getter produced
        ' some text.
        propertyCode = Me.RenderGetter(memberToRender)
        If propertyCode.Length > 0 Then
            sb.Append(propertyCode)
            first = True
        End If

        propertyCode = Me.RenderSetter(memberToRender)
        If propertyCode.Length > 0 Then
            If first Then
                sb.Append(" ")
            End If
            sb.Append(propertyCode)
        End If

        sb.Append("}")

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' An access modifier is written only when the getter's access differs from the property's. If
    ''' that different access is not set to be documented, the whole getter is left out. For
    ''' example, a public property with a private getter, while comPrivate is off, renders as "
    ''' {set;}".
    ''' </summary>
    Private Function RenderGetter(ByVal propertyMember As PropertyDocumenter) As String
        Dim propertyCode As String
        Dim ret As StringBuilder = New StringBuilder()

        If propertyMember.HasGetter Then
            If propertyMember.GetterAccess <> propertyMember.Accessibility Then
                Dim isInterface As Boolean = False
                ' If ParentKind throws, the exception is ignored and the property is treated as
                ' not belonging to an interface.
                Try
                    If Me._codeMember.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterface = True
                    End If
                Catch ex As Exception
                    ' Unknown member or Macro error - ignore
                End Try
                ' In an interface, GetAccessString returns empty, so a differing accessor there
                ' still renders as plain "get;".
                If isInterface OrElse Me.IsAccessDocumented(propertyMember.GetterAccess) Then
                    ret.Append(Me.GetAccessString(propertyMember.GetterAccess))
                Else
                    Return String.Empty
                End If
            End If
            ret.Append("get;")
            propertyCode = ret.ToString()
        Else
            propertyCode = String.Empty
        End If

        Return propertyCode
    End Function

    ''' <summary>
    ''' Mirrors RenderGetter for the setter. A setter whose differing access is not documented is
    ''' left out, and "set;" is written otherwise.
    ''' </summary>
    Private Function RenderSetter(ByVal propertyMember As PropertyDocumenter) As String
        Dim propertyCode As String
        Dim ret As StringBuilder = New StringBuilder()
        If propertyMember.HasSetter Then
            If propertyMember.SetterAccess <> propertyMember.Accessibility Then
                Dim isInterface As Boolean = False
                Try
                    If Me._codeMember.ParentKind = EnvDTE.vsCMElement.vsCMElementInterface Then
                        isInterface = True
                    End If
                Catch ex As Exception
                    ' Unknown member or Macro error - ignore
                End Try
                If isInterface OrElse Me.IsAccessDocumented(propertyMember.SetterAccess) Then
                    ret.Append(Me.GetAccessString(propertyMember.SetterAccess))
                Else
                    Return String.Empty
                End If
            End If
            ret.Append("set;")
            propertyCode = ret.ToString()
        Else
            propertyCode = String.Empty
        End If

        Return propertyCode
    End Function

    ''' <summary>
    ''' Does not render a declaration. It writes the $TEXT-SEE$ marker followed by converter links
    ''' to the get and set accessors of the dependency property. With both present, this gives
    ''' "$TEXT-SEE$ &lt;get link&gt;, &lt;set link&gt;", and the comma appears only when both links
    ''' are written.
    ''' </summary>
    Private Function RenderPropertyLinks() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim code As PropertyElement = CType(Me._codeMember, PropertyElement)
        sb.Append("$TEXT-SEE$ ")
        Dim param As DocReference
        If code.HasGetter Then
            param = New DocReference(code.DependencyProperty.GetAccessor, Me._codeMember)
            param.Label = code.DependencyProperty.GetAccessor.PureName
            sb.Append(Me._textConverter.ConvertItem(param))
        End If
        If code.HasSetter Then
            If code.HasGetter Then
                sb.Append(", ")
            End If
            param = New DocReference(code.DependencyProperty.SetAccessor, Me._codeMember)
            param.Label = code.DependencyProperty.SetAccessor.PureName
            sb.Append(Me._textConverter.ConvertItem(param))
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Maps each access level to its documentation flag in the project settings. The result is True
    ''' only when that flag is set, and any access value not listed here gives False.
    ''' </summary>
    Private Function IsAccessDocumented(ByVal access As EnvDTE.vsCMAccess) As Boolean
        Select Case access
            Case EnvDTE.vsCMAccess.vsCMAccessPublic
                If Not Me._projectSettings.comPublic Then
                    Return False
                End If

            Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                If Not Me._projectSettings.comPrivate Then
                    Return False
                End If

            Case EnvDTE.vsCMAccess.vsCMAccessProject
                If Not Me._projectSettings.comFriend Then
                    Return False
                End If

            Case EnvDTE.vsCMAccess.vsCMAccessProtected
                If Not Me._projectSettings.comProtected Then
                    Return False
                End If

            Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                If Not Me._projectSettings.comProtectedFriend Then
                    Return False
                End If

            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A property without parameters gives its name. An indexer gives "this[" followed by the
    ''' parameter types and "]", for example "this[int]".
    ''' </summary>
    Private Function RenderPropertyTitle() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As PropertyDocumenter = CType(Me._codeMember, PropertyDocumenter)

        If memberToRender.GetParamCollection().Count <= 0 Then
            '-- Property name
            sb.Append(memberToRender.PureName)
        Else
            sb.Append("this[")
            sb.Append(Me.RenderParameterTypes())
            sb.Append("]")
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders methods and constructors. For an extension method, ExtensionAttribute is left out
    ''' and the first parameter is written with "this".
    ''' </summary>
    Private Function RenderMethod() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)

        sb.Append(Me.GetAttributesText(memberToRender.IsExtensionMethod))
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())

        If memberToRender.IsShared Then
            sb.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            sb.Append("static ")
        End If
        If memberToRender.IsNotOverridable Then
            sb.Append("sealed ")
        End If
        If memberToRender.IsMustOverride Then
            sb.Append("abstract ")
        ElseIf memberToRender.IsOverrides Then
            sb.Append("override ")
        ElseIf memberToRender.IsOverridable Then
            sb.Append("virtual ")
        End If

        ' Constructors have no return type and take the name of their parent type, following C#
        ' constructor syntax.
        If memberToRender.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
            sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
            sb.Append(" ")

            sb.Append(memberToRender.PureName)
        Else
            sb.Append(memberToRender.ParentName)
        End If

        sb.Append(Me.RenderTypeParameters())
        sb.Append("(")
        sb.Append(Me.RenderParameters(memberToRender.IsExtensionMethod))
        sb.Append(")")

        sb.Append(Me.RenderTypeConstraints())

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' For an extension method, "this " goes right after the opening parenthesis. So if the
    ''' parameter display names are "String" and "Integer", the title reads "Name(this string,
    ''' int)".
    ''' </summary>
    Private Function RenderMethodTitle() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)

        If memberToRender.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
            sb.Append(memberToRender.PureName)
        Else
            sb.Append(memberToRender.ParentName)
        End If

        sb.Append(Me.RenderTypeParameters())
        sb.Append("(")
        If memberToRender.IsExtensionMethod Then
            sb.Append("this ")
        End If
        sb.Append(Me.RenderParameterTypes())
        sb.Append(")")

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders operators. A conversion operator is written as "explicit operator" or "implicit
    ''' operator" followed by the target type, and its symbol is empty. Any other operator is
    ''' written as the return type, then "operator", then the symbol, for example "static
    ''' &lt;type&gt; operator +(...)". Shadows is not written for operators.
    ''' </summary>
    Private Function RenderOperator() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)

        sb.Append(Me.GetAttributesText(memberToRender.IsExtensionMethod))
        sb.Append(Me.GetAccessString())

        If memberToRender.IsShared Then
            sb.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            sb.Append("static ")
        End If

        ' GetDeclaration and GetTitleText only call this for OperatorMember or OperatorMethod, so
        ' one of the two branches below always sets the kind.
        Dim caseConversionAddOperator As OperatorKind
        If TypeOf memberToRender Is OperatorMember Then
            '-- Application level operator
            caseConversionAddOperator = CType(memberToRender, OperatorMember).OperatorName
        ElseIf TypeOf memberToRender Is OperatorMethod Then
            '-- Class level operator
            caseConversionAddOperator = CType(memberToRender, OperatorMethod).Kind
        End If

        Dim bIsConversionOperator As Boolean = False
        If caseConversionAddOperator = OperatorKind.Explicit Then
            sb.Append("explicit ")
            bIsConversionOperator = True
        ElseIf caseConversionAddOperator = OperatorKind.Implicit Then
            sb.Append("implicit ")
            bIsConversionOperator = True
        End If

        If bIsConversionOperator Then
            sb.Append("operator ")
        End If

        sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        If Not bIsConversionOperator Then
            sb.Append("operator ")
        End If

        sb.Append(Me.GetOperatorSymbol(caseConversionAddOperator))
        sb.Append(Me.RenderTypeParameters())

        sb.Append("(")
        sb.Append(Me.RenderParameters(memberToRender.IsExtensionMethod))
        sb.Append(")")

        sb.Append(Me.RenderTypeConstraints())

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Uses the member's Name exactly as stored, with no symbol mapping and no parameters.
    ''' </summary>
    Private Function RenderOperatorTitle() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As MethodMember = CType(Me._codeMember, MethodMember)

        sb.Append(memberToRender.Name)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Translates a VB operator kind into its C# token. VB concatenation (&amp;) becomes "+".
    ''' Integer division keeps "\" and Like keeps "Like". Explicit and Implicit give an empty
    ''' string, because RenderOperator puts the target type where the symbol would go.
    ''' </summary>
    Private Function GetOperatorSymbol(ByVal operatorKind As OperatorKind) As String
        Dim operatorString As String

        Select Case operatorKind
            Case OperatorKind.Addition
                operatorString = "+"
            Case OperatorKind.BitwiseAnd
                operatorString = "&"
            Case OperatorKind.BitwiseOr
                operatorString = "|"
            Case OperatorKind.Concatenate
                operatorString = "+"
            Case OperatorKind.Decrement
                operatorString = "--"
            Case OperatorKind.Division
                operatorString = "/"
            Case OperatorKind.Equality
                operatorString = "=="
            Case OperatorKind.ExclusiveOr
                operatorString = "^"
            Case OperatorKind.Explicit
                operatorString = String.Empty
            Case OperatorKind.Exponent
                operatorString = "^"
            Case OperatorKind.False
                operatorString = "false"
            Case OperatorKind.GreaterThan
                operatorString = ">"
            Case OperatorKind.GreaterThanOrEqual
                operatorString = ">="
            Case OperatorKind.Implicit
                operatorString = String.Empty
            Case OperatorKind.Increment
                operatorString = "++"
            Case OperatorKind.Inequality
                operatorString = "!="
            Case OperatorKind.IntegerDivision
                operatorString = "\"
            Case OperatorKind.LeftShift
                operatorString = "<<"
            Case OperatorKind.LessThan
                operatorString = "<"
            Case OperatorKind.LessThanOrEqual
                operatorString = "<="
            Case OperatorKind.Like
                operatorString = "Like"
            Case OperatorKind.LogicalNot
                operatorString = "!"
            Case OperatorKind.Modulus
                operatorString = "%"
            Case OperatorKind.Multiply
                operatorString = "*"
            Case OperatorKind.OnesComplement
                operatorString = "~"
            Case OperatorKind.RightShift
                operatorString = ">>"
            Case OperatorKind.Subtraction
                operatorString = "-"
            Case OperatorKind.True
                operatorString = "true"
            Case OperatorKind.UnaryNegation
                operatorString = "-"
            Case OperatorKind.UnaryPlus
                operatorString = "+"
            Case Else

        End Select

        Return operatorString
    End Function

    ''' <summary>
    ''' Writes each parameter on its own line, indented three spaces after an $EOL$ marker. Every
    ''' parameter after the first starts with a comma before its marker, and a final $EOL$ puts the
    ''' closing parenthesis on its own line. For parameters a and b this gives ",$EOL$" between
    ''' them, and their names appear as $i$a$ii$ and $i$b$ii$. With no parameters, the result is
    ''' empty, so callers write "()".
    ''' </summary>
    Private Function RenderParameters(Optional ByVal isExtensionMethod As Boolean = False) As String
        If Me._codeMember.GetParamCollection().Count <= 0 Then
            Return String.Empty
        End If

        Dim ret As StringBuilder = New StringBuilder()
        Dim firstParam As Boolean = True

        Dim codeParam As ParamInfo
        For Each codeParam In Me._codeMember.GetParamCollection()
            If Not firstParam Then
                ret.Append(",")
            End If
            ret.Append("$EOL$")
            ret.Append("   ")

            ' Parameter attributes end with their own $EOL$, so the parameter text after them is
            ' indented again by three spaces.
            Dim attributes As String = Me.FormatAttributes(codeParam.Attributes, False)
            If attributes.Length > 0 Then
                ret.Append(attributes)
                ret.Append("   ")
            End If

            ' The firstParam flag is still True only for the first parameter, so only that
            ' parameter can get "this".
            If isExtensionMethod And firstParam Then
                ret.Append("this ")
            End If
            firstParam = False
            ' A ByRef parameter becomes "ref". It becomes "out" only when it is a
            ' MethodParameterInfo with IsOut set.
            If Not codeParam.IsByVal Then
                If Not TypeOf codeParam Is MethodParameterInfo Then
                    ret.Append("ref ")
                ElseIf Not CType(codeParam, MethodParameterInfo).IsOut Then
                    ret.Append("ref ")
                Else
                    ret.Append("out ")
                End If
            End If
            If codeParam.IsParamArray Then
                ret.Append("params ")
            End If

            '-- Type
            ret.Append(Me.FormatTypeReference(codeParam.TypeRef))
            ' For a ParamArray parameter, exactly "[]" is written instead of the type's own array
            ' suffix, after the "params" keyword written above.
            If Not codeParam.IsParamArray Then
                ret.Append(ConvertArrayBrackets(codeParam.TypeRef.ArraySuffix))
            Else
                ret.Append("[]")
            End If

            '-Parameter name
            ret.Append(" $i$")
            ret.Append(codeParam.Name)
            ret.Append("$ii$")

            '-- Parameter default value
            If codeParam.IsOptional And Not codeParam.IsParamArray Then
                '-- Write default parameter value
                ret.Append(" = ")
                ret.Append(codeParam.DefaultValue.Replace("$", "$$"))
            End If
        Next
        ret.Append("$EOL$")

        Return ret.ToString()
    End Function

    ''' <summary>
    ''' Builds the type-only list used in titles, separated by ", ", with no markers and no names.
    ''' It uses MapVbTypeToCSharp on DisplayName rather than FormatTypeReference, so the types are
    ''' plain text and not links.
    ''' </summary>
    Private Function RenderParameterTypes() As String
        If Me._codeMember.GetParamCollection().Count <= 0 Then
            Return String.Empty
        End If

        Dim ret As StringBuilder = New StringBuilder()
        Dim firstParam As Boolean = True

        Dim codeParam As ParamInfo
        For Each codeParam In Me._codeMember.GetParamCollection()
            If Not firstParam Then
                ret.Append(", ")
            End If
            firstParam = False
            If Not codeParam.IsByVal Then
                If TypeOf codeParam Is MethodParameterInfo Then
                    If CType(codeParam, MethodParameterInfo).IsOut Then
                        ret.Append("out ")
                    Else
                        ret.Append("ref ")
                    End If
                Else
                    ret.Append("ref ")
                End If
            End If
            If codeParam.IsParamArray Then
                ret.Append("params ")
            End If

            '-- Type
            ret.Append(MapVbTypeToCSharp(codeParam.TypeRef.DisplayName))
            If Not codeParam.IsParamArray Then
                ret.Append(ConvertArrayBrackets(codeParam.TypeRef.ArraySuffix))
            Else
                ret.Append("[]")
            End If
        Next

        Return ret.ToString()
    End Function

    ''' <summary>
    ''' Renders "const", the type, the name and the initializer converted by FormatConstantValue.
    ''' For example, a public Integer constant Max with the value 10 ends in "const &lt;type&gt; Max
    ''' = 10". No "static" is written, because C# constants are static without it.
    ''' </summary>
    Private Function RenderConstant() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As FieldDocElement = CType(Me._codeMember, FieldDocElement)

        sb.Append(Me.GetAttributesText())
        sb.Append(Me.GetShadowsText())

        sb.Append(Me.GetAccessString())

        sb.Append("const ")

        sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        sb.Append(memberToRender.PureName)
        ' The " = value" part is left out when the constant has no initializer text.
        If memberToRender.InitExpression.Length <> 0 Then
            sb.Append(" = ")
            sb.Append(FormatConstantValue(memberToRender.InitExpression))
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders a field: "static" for shared or module members, "readonly" for ReadOnly fields, then
    ''' the type and the name. Initial values are not written.
    ''' </summary>
    Private Function RenderVariable() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As VariableElement = CType(Me._codeMember, VariableElement)

        sb.Append(Me.GetAttributesText())

        sb.Append(Me.GetShadowsText())

        sb.Append(Me.GetAccessString())

        If memberToRender.IsShared Then
            sb.Append("static ")
        ElseIf Me._codeMember.IsModule Then
            sb.Append("static ")
        End If
        If memberToRender.IsReadOnly Then
            sb.Append("readonly ")
        End If

        sb.Append(Me.FormatTypeReference(memberToRender.ReturnTypeParameter.TypeRef))
        sb.Append(ConvertArrayBrackets(memberToRender.ReturnTypeParameter.TypeRef.ArraySuffix))
        sb.Append(" ")

        sb.Append(memberToRender.PureName)

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders "struct", the name and the type parameters, then an interface list. After " : ",
    ''' each interface after the first starts on a new line indented three spaces, for example " :
    ''' &lt;I1&gt;,$EOL$   &lt;I2&gt;".
    ''' </summary>
    Private Function RenderStructure() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As StructureDocElement = CType(Me._codeMember, StructureDocElement)

        sb.Append(Me.GetAttributesText())
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())

        sb.Append("struct ")

        sb.Append(Me._codeMember.PureName)
        sb.Append(Me.RenderTypeParameters())

        ' Implemented interfaces
        If memberToRender.ImplementedInterfaces.Count > 0 Then
            sb.Append(" : ")

            Dim firstInterface As Boolean = True
            Dim interfaceType As TypeReference
            For Each interfaceType In memberToRender.ImplementedInterfaces
                If Not firstInterface Then
                    sb.Append(",$EOL$   ")
                End If
                firstInterface = False
                sb.Append(Me.FormatTypeReference(interfaceType))
            Next
        End If

        sb.Append(Me.RenderTypeConstraints())

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' A module becomes "sealed class Name", with only attributes and access. It gets no shadows
    ''' modifier, type parameters, base list or constraints. Other classes list the base type unless
    ''' it is System.Object, then the interfaces.
    ''' </summary>
    Private Function RenderClass() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As ClassElement = CType(Me._codeMember, ClassElement)
        If memberToRender.ElementKind <> EnvDTE.vsCMElement.vsCMElementModule Then
            sb.Append(Me.GetAttributesText())
            sb.Append(Me.GetShadowsText())
            sb.Append(Me.GetAccessString())

            ' A shared class is written as "static".
            If memberToRender.IsShared Then
                sb.Append("static ")
            End If
            If memberToRender.IsAbstract Then
                ' MustInherit is allowed only for classes (not for structs)
                sb.Append("abstract ")
            End If
            If memberToRender.IsNotInheritable Then
                ' NotInheritable is allowed only for classes (not for structs)
                sb.Append("sealed ")
            End If

            sb.Append("class ")

            sb.Append(Me._codeMember.PureName)
            sb.Append(Me.RenderTypeParameters())

            Dim firstBaseType As Boolean = True
            ' Base class
            If (memberToRender.BaseType.FullName.Equals("System.Object") = False) Then
                sb.Append(" : ")
                sb.Append(Me.FormatTypeReference(memberToRender.BaseType))
                firstBaseType = False
            End If

            ' Implemented interfaces
            If (memberToRender.ImplementedInterfaces.Count > 0) Then

                Dim interfaceType As TypeReference
                For Each interfaceType In memberToRender.ImplementedInterfaces
                    If firstBaseType = False Then
                        sb.Append(",$EOL$   ")
                    Else
                        sb.Append(" : ")
                    End If
                    firstBaseType = False
                    sb.Append(Me.FormatTypeReference(interfaceType))
                Next
            End If

            sb.Append(Me.RenderTypeConstraints())
        Else
            sb.Append(Me.GetAttributesText())
            sb.Append(Me.GetAccessString())
            sb.Append("sealed class ")

            sb.Append(Me._codeMember.PureName)
        End If
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Renders "interface", the name and the type parameters, then the inherited interfaces in the
    ''' same ", then new indented line" layout as structures, then the where clauses.
    ''' </summary>
    Private Function RenderInterface() As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim memberToRender As InterfaceElement = CType(Me._codeMember, InterfaceElement)

        sb.Append(Me.GetAttributesText())
        sb.Append(Me.GetShadowsText())
        sb.Append(Me.GetAccessString())

        sb.Append("interface ")

        sb.Append(Me._codeMember.PureName)
        sb.Append(Me.RenderTypeParameters())

        ' Interfaces
        If memberToRender.GetInherits().Count > 0 Then
            sb.Append(" : ")
            Dim firstInterface As Boolean = True
            Dim interfaceType As TypeReference
            For Each interfaceType In memberToRender.GetInherits()
                If Not firstInterface Then
                    sb.Append(",$EOL$   ")
                End If
                firstInterface = False
                sb.Append(Me.FormatTypeReference(interfaceType))
            Next
        End If
        sb.Append(Me.RenderTypeConstraints())

        Return sb.ToString()
    End Function

#End Region

#Region "Privates"
    ''' <summary>
    ''' If the full type name is a key in TypeNameMap, the full name is written as it is. Otherwise
    ''' a DocReference is built with the C# label from ShortName and a cref of "T:" plus the full
    ''' name, and the converter's output is written. For a generic type, each type argument is
    ''' formatted recursively with its own array suffix, so a list of Integer arrays renders as the
    ''' list's text followed by "&lt;", the int link, "[]" and "&gt;".
    ''' </summary>
    Friend Function FormatTypeReference(ByVal typeRef As TypeReference) As String
        ' Comment editor links for single member: if it is enabled for one code element,
        ' we have to disable it for another ones.
        Dim savedAutoRefresh As Boolean = HelpSettings.AutoRefresh
        HelpSettings.AutoRefresh = False

        '-- Type
        Dim ret As StringBuilder = New StringBuilder()

        Dim link As String = Nothing

        ' Check the dictionary (links are in general code elements, including language dependent ones).
        If Not Me._codeMember.TypeNameMap.TryGetValue(typeRef.FullName, link) Then
            ' Not found in dictionary. Search for possible link.
            Dim info As DocReference = New DocReference(Me._codeMember.Repository)
            info.Label = MapVbTypeToCSharp(typeRef.ShortName)
            info.CrefName = "T:" & typeRef.FullName
            ret.Append(Me._textConverter.ConvertItem(info))
        Else
            ' Link found in dictionary
            ret.Append(typeRef.FullName)
        End If

        If typeRef.IsGeneric Then
            ret.Append("<")

            Dim first As Boolean = True
            Dim codeParam As TypeReference
            For Each codeParam In typeRef.TypeArguments
                If Not first Then
                    ret.Append(", ")
                End If
                first = False

                ' Write type
                ret.Append(Me.FormatTypeReference(codeParam))

                ret.Append(ConvertArrayBrackets(codeParam.ArraySuffix))
            Next

            ret.Append(">")
        End If

        ' Restore "link create" status
        HelpSettings.AutoRefresh = savedAutoRefresh

        Return ret.ToString()
    End Function

    ''' <summary>
    ''' Writes one where clause per type parameter that has constraints, each on a new indented
    ''' line. VB Class, Structure and New become class, struct and new(), and any other constraint
    ''' becomes a type link. For example, Class, New and one interface give "$EOL$   where T :
    ''' class, new(), &lt;interface link&gt;". Type parameters without constraints add nothing.
    ''' </summary>
    Private Function RenderTypeConstraints() As String
        If Me._codeMember.GetTypeParamCollection().Count > 0 Then
            Dim ret As StringBuilder = New StringBuilder()

            Dim param As ITypeParameter
            For Each param In Me._codeMember.GetTypeParamCollection()
                If param.Constraints.Count > 0 Then
                    ret.Append("$EOL$")
                    ret.Append("   ")
                    ret.Append("where ")

                    ' Type param name
                    ret.Append(param.Name)

                    ret.Append(" : ")

                    Dim first As Boolean = True
                    Dim constraint As ParamInfo
                    For Each constraint In param.Constraints
                        If Not first Then
                            ret.Append(", ")
                        End If
                        first = False
                        If constraint.Name.Equals("Class") Then
                            ret.Append("class")
                        ElseIf constraint.Name.Equals("Structure") Then
                            ret.Append("struct")
                        ElseIf constraint.Name.Equals("New") Then
                            ret.Append("new()")
                        Else
                            ret.Append(Me.FormatTypeReference(constraint.TypeRef))
                        End If
                    Next
                End If
            Next
            Return ret.ToString()
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Gives "&lt;T, U&gt;" when the member is generic and an empty string otherwise. Only the
    ''' names are written here, because RenderTypeConstraints writes the constraints after the
    ''' parameter list.
    ''' </summary>
    Private Function RenderTypeParameters() As String
        If Me._codeMember.IsGeneric Then
            Dim first As Boolean = True
            Dim typeParams As StringBuilder = New StringBuilder("<")
            Dim param As ITypeParameter
            For Each param In Me._codeMember.GetTypeParamCollection()
                If Not first Then
                    typeParams.Append(", ")
                End If
                first = False
                ' Name of the generic parameter
                typeParams.Append(param.Name)
            Next
            typeParams.Append(">")
            Return typeParams.ToString()
        Else
            Return String.Empty
        End If
    End Function
#End Region
End Class
