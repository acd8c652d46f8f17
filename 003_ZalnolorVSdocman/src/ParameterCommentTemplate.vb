' Comment rule for a single parameter. CurrentParameter feeds the name and type conditions.
' OnSetMacros fills the template macros from that parameter alone, and GetParameterNote builds the
' optional/required note. The note texts come from the project's template file and are cached in
' shared fields keyed on template path and locale. All instances therefore share one loaded set
' until either setting changes.
Imports Zalnolor.VSdocman.Settings
Imports System.Text

Friend Class ParameterCommentTemplate
    Inherits CommentRule

    ''' <summary>
    ''' Returned by CodeMember while none is set, so GetParameterNote and LoadTemplateTexts always
    ''' have a member to query.
    ''' </summary>
    Private Shared _defaultCodeMember As CodeMember2 = New ClassElement(Nothing, Nothing)

    Private _codeMember As CodeMember2

    Public Overrides ReadOnly Property Kind() As String
        Get
            Return "parameter"
        End Get
    End Property

    Public Overrides Property CodeMember() As CodeMember2
        Get
            If _codeMember Is Nothing Then
                Return _defaultCodeMember
            End If
            Return _codeMember
        End Get
        Set(ByVal value As CodeMember2)
            _codeMember = value
        End Set
    End Property

    Public Sub New()
        Name = "Parameter"
        CommentTemplate = ""
        NameCondition = New CommentCondition("", "")
        NameCondition.DisplayName = "Parameter Name"
        NameCondition.Enabled = True
        TypeCondition = New CommentCondition("", "")
        TypeCondition.DisplayName = "Parameter Type"
        TypeCondition.Enabled = True
    End Sub

    Private Shared _optionalText As String = Nothing

    Private Shared _requiredText As String = Nothing

    Private Shared _defaultValueText As String = Nothing

    Private Shared _cachedTemplatePath As String = String.Empty

    Private Shared _cachedTemplateLocale As String = String.Empty

    Private _currentParameter As ParamInfo

    Public Property CurrentParameter() As ParamInfo
        Get
            Return _currentParameter
        End Get
        Set(ByVal value As ParamInfo)
            ' Copies the name and full type name into the conditions. With no TypeRef the type
            ' input becomes empty, and assigning Nothing leaves both inputs as they were.
            _currentParameter = value
            If Not value Is Nothing Then
                NameCondition.Input = value.Name
                Dim typeRef As TypeReference = value.TypeRef
                If Not typeRef Is Nothing Then
                    TypeCondition.Input = typeRef.FullNameWithSuffix
                    Return
                End If
                TypeCondition.Input = String.Empty
            End If
        End Set
    End Property

    Protected Overrides Sub OnSetMacros(ByVal tpl As TemplateExpander, ByVal parametersCommentSettings As CommentSettings2)
        ' The base class is not called, so every macro is set here; nothing is set when no
        ' parameter is current.
        If CurrentParameter Is Nothing Then Exit Sub
        tpl.SetValue("CURSOR", CommentSettings2.CursorPlaceholder)
        Dim now As DateTime = DateTime.Now
        tpl.SetValue("DATE", now.ToShortDateString())
        tpl.SetValue("TIME", now.ToShortTimeString())
        tpl.SetValue("COMPUTER-NAME", System.Environment.MachineName)
        tpl.SetValue("USER-NAME", System.Environment.UserName)
        Dim environmentVariables As IDictionary = System.Environment.GetEnvironmentVariables()
        Dim entry As Object
        ' Each environment variable becomes a macro named by its upper-cased key in percent signs,
        ' so Path gives %PATH%.
        For Each entry In environmentVariables
            Dim item As DictionaryEntry = CType(entry, DictionaryEntry)
            tpl.SetValue("%" & item.Key.ToString().ToUpper() & "%", item.Value.ToString())
        Next

        ' The member macros take the parameter name, and the declaring-type and other member-only
        ' macros are emptied.
        tpl.SetValue("MEMBER-NAME", CurrentParameter.Name)
        tpl.SetValue("MEMBER-FULLNAME", CurrentParameter.Name)
        tpl.SetValue("MEMBER-CREF", String.Empty)
        tpl.SetValue("DECLARING-TYPE-NAME", String.Empty)
        tpl.SetValue("DECLARING-TYPE-FULLNAME", String.Empty)
        tpl.SetValue("DECLARING-TYPE-KIND", String.Empty)
        tpl.SetValue("DECLARING-TYPE-CREF", String.Empty)
        tpl.SetValue("DESCRIPTION-ATTRIBUTE", String.Empty)
        tpl.SetValue("TYPE-PARAMETERS", String.Empty)

        ' Type macros are left empty when CurrentParameter.TypeRef is not set.
        Dim typeRef As TypeReference = CurrentParameter.TypeRef
        tpl.SetValue("TYPE-NAME", If(typeRef Is Nothing, String.Empty, typeRef.ShortName))
        tpl.SetValue("TYPE-FULLNAME", If(typeRef Is Nothing, String.Empty, typeRef.FullNameWithSuffix))
        tpl.SetValue("TYPE-CREF", If(typeRef Is Nothing, String.Empty, "T:" + typeRef.FullName))

        tpl.SetValue("PARAMETERS", String.Empty)
        tpl.SetValue("PROPERTY-GET-OR-SET", String.Empty)

    End Sub

    Friend Overrides Function Clone() As CommentRule
        Dim copy As New ParameterCommentTemplate
        CopyTo(copy)
        Return copy
    End Function

    Friend Function GetParameterNote() As String
        Dim result As String = String.Empty
        Dim hasOptionalParameter As Boolean = False

        ' A note is produced only when the member has at least one optional parameter that is not
        ' a ParamArray; otherwise the result is empty.
        For Each param As ParamInfo In CodeMember.GetParamCollection()
            If param.IsOptional And Not param.IsParamArray Then
                hasOptionalParameter = True
                Exit For
            End If
        Next
        If hasOptionalParameter Then
            ' For an optional parameter, the note is the optional text, then, if a default exists,
            ' the default-value text, the default and a period; default 5 ends the note with "5.".
            ' Dollar signs in the default are doubled, and the whole note is then XML-escaped.
            If CurrentParameter.IsOptional Then
                result = GetOptionalText()
                If CurrentParameter.DefaultValue.Length <> 0 Then
                    result = result + GetDefaultValueText() + CurrentParameter.DefaultValue.Replace("$", "$$") + "."
                End If
            Else
                result = GetRequiredText()
            End If

            result = EscapeXml(result)
        End If

        Return result
    End Function

    Private Function EscapeXml(ByVal text As String) As String
        ' & is replaced first so the entities added by the later replacements are not escaped
        ' again; "a<b" gives "a&lt;b".
        Dim sb As New StringBuilder(text)
        sb.Replace("&", "&amp;")
        sb.Replace("<", "&lt;")
        sb.Replace(">", "&gt;")
        sb.Replace("""", "&quot;")
        sb.Replace("'", "&apos;")
        Return sb.ToString()
    End Function

    Private Sub LoadTemplateTexts()
        Try
            Dim profile As ProjectProfile = CodeMember.ProjectSettings
            Dim templatePath As String = profile.templatePath
            Dim templateLocale As String = profile.templateLocale
            ' Cache hit when both path and locale match the last completed load.
            If _cachedTemplatePath = templatePath And _cachedTemplateLocale = templateLocale Then Return
            ' Texts are cleared before loading. If loading throws, the cache keys keep their old
            ' values, so the next call tries again.
            _optionalText = String.Empty
            _requiredText = String.Empty
            _defaultValueText = String.Empty
            Dim tpl As TemplateExpander = New TemplateExpander(profile)
            tpl.LoadTemplateFile(templatePath, templateLocale, True)
            _optionalText = tpl.GetValue("PARAM-OPTIONAL", False)
            _requiredText = tpl.GetValue("PARAM-REQUIRED", False)
            _defaultValueText = tpl.GetValue("PARAM-DEFAULT-VALUE-IS", False)
            _cachedTemplatePath = templatePath
            _cachedTemplateLocale = templateLocale
        Catch
        End Try
    End Sub

    Private Function GetOptionalText() As String
        Me.LoadTemplateTexts()
        Return _optionalText
    End Function

    Private Function GetRequiredText() As String
        Me.LoadTemplateTexts()
        Return _requiredText
    End Function

    Friend Function GetDefaultValueText() As String
        Me.LoadTemplateTexts()
        Return _defaultValueText
    End Function

End Class
