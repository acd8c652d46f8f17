Imports System.Collections.Generic

Imports EnvDTE
Imports EnvDTE80

''' <summary>
''' A comment rule holds a comment template together with a name condition
''' and a type condition. The name condition is typically used to check
''' the codemember name, the type condition to check the type name.
''' </summary>
Friend Class CommentRule

#Region " Public vars "

    ''' <summary>
    ''' Indicates whether the comment rule is protected.
    ''' </summary>

    Public Property IsProtected() As Boolean
        Get
            Return _isProtected
        End Get
        Set(ByVal value As Boolean)
            _isProtected = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the Kind of the comment rule.
    ''' </summary>

    Public Overridable ReadOnly Property [Kind]() As String
        Get
            Return "general"
        End Get
    End Property

    ''' <summary>
    ''' Reference to the codemember on which the comment will be inserted,
    ''' edited or verified.
    ''' </summary>
    Public Overridable Property CodeMember() As CodeMember2
        Get
            Return _codeMember
        End Get
        Set(ByVal value As CodeMember2)

            ' Assigning Nothing leaves NameCondition.Input unchanged. Only a non-null member
            ' overwrites it, and NameCondition must already exist, which the constructor ensures.
            _codeMember = value

            ' save the codemember name in the name condition

            If CodeMember IsNot Nothing Then NameCondition.Input = value.FullName

        End Set
    End Property

    ''' <summary>
    ''' Reference to comment object.
    ''' </summary>
    Friend Property InheritedComment() As CommentInfo
        Get
            Return _inheritedComment
        End Get
        Set(ByVal value As CommentInfo)
            _inheritedComment = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the name of the comment rule.
    ''' </summary>
    ''' <value>Comment rule name.</value>
    ''' <returns>Returns comment rule name.</returns>

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the comment template that is used to generate the comment.
    ''' </summary>
    ''' <value>Comment rule template.</value>
    ''' <returns>Returns comment rule template.</returns>

    Public Property CommentTemplate() As String
        Get
            Return _commentTemplate
        End Get
        Set(ByVal value As String)
            _commentTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Condition that is used to check the codemember name.
    ''' </summary>

    Public Property NameCondition() As CommentCondition
        Get
            Return _nameCondition
        End Get
        Set(ByVal value As CommentCondition)
            _nameCondition = value
        End Set
    End Property

    ''' <summary>
    ''' Condition that is used to check the codemember type.
    ''' </summary>

    Public Property TypeCondition() As CommentCondition
        Get
            Return _typeCondition
        End Get
        Set(ByVal value As CommentCondition)
            _typeCondition = value
        End Set
    End Property

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Creates new comment rule.
    ''' </summary>

    Sub New()

        Me.Name = "Comment"
        Me.CommentTemplate = "<summary>" & vbCrLf & vbCrLf & "</summary>"

        Me.NameCondition = New CommentCondition("", "")
        Me.NameCondition.DisplayName = "Name"
        Me.NameCondition.Enabled = True

        Me.TypeCondition = New CommentCondition("", "")
        Me.TypeCondition.DisplayName = "Return Type"
        ' With the type condition disabled, a new rule is decided by the name condition alone.
        Me.TypeCondition.Enabled = False

    End Sub

    ''' <summary>
    ''' Verifies if the rule is valid for the current codemember.
    ''' </summary>
    ''' <returns>A Boolean value indicating if the rule is valid.</returns>

    Function IsValid() As Boolean

        Dim result As Boolean = True

        ' Without a code member the rule never applies, whatever the conditions say.
        If CodeMember Is Nothing Then Return False

        ' And, not AndAlso, so Applies runs on both conditions even when the first fails.
        result = result And NameCondition.Applies()
        result = result And TypeCondition.Applies()

        Return result

    End Function

    ''' <summary>
    ''' Generates the comment that should be used instead of orginal comment.
    ''' </summary>
    ''' <param name="additionalText">Additional comment text.</param>
    ''' <param name="commentSettings">Comment Parameters Object reference.</param>
    ''' <returns>The generated test that will be used instead of orginal comment.</returns>
    ''' <remarks>If the CodeMember is Nothing then returns empty string.</remarks>

    Public Function GenerateComment(ByVal additionalText As String, ByVal commentSettings As CommentSettings2) As String

        Dim tempComment As String = String.Empty

        ' OnSetMacros reads CodeMember throughout, so expansion is skipped when it is Nothing.
        If CodeMember Is Nothing Then Return tempComment

        Dim expander As TemplateExpander
        ' Each call gets a new expander and value dictionary, so macro values from an earlier call
        ' do not carry over.
        expander = New TemplateExpander(New Settings.ProjectProfile())
        expander.Values = New Dictionary(Of String, Object)

        ' fill template with macros
        Me.OnSetMacros(expander, commentSettings)

        ' add additional comment text
        If additionalText.Trim().Length <= 0 Then
            ' additionalText must not be Nothing, since Trim is called on it. Whitespace-only text
            ' is dropped. Other text is appended to the template on a new line.
            expander.SetValue("COMMENT-TEMPLATE", CommentTemplate)
        Else
            expander.SetValue("COMMENT-TEMPLATE", CommentTemplate & vbCrLf & additionalText)
        End If

        ' generate the comment
        tempComment = expander.GetValue("COMMENT-TEMPLATE", False)

        Return tempComment

    End Function

#End Region

#Region " Protected methods "

    ''' <summary>
    ''' Sets the specific macros values.
    ''' </summary>
    ''' <param name="tpl">Template Object to use.</param>
    ''' <param name="parametersCommentSettings">Comment parameters object reference.</param>
    ''' <remarks>Do not forget to call base class method.</remarks>

    Protected Overridable Sub OnSetMacros(ByVal tpl As TemplateExpander, ByVal parametersCommentSettings As CommentSettings2)

        ' the cursor position is marked with this placeholder
        tpl.SetValue("CURSOR", CommentSettings2.CursorPlaceholder)

        ' DATE and TIME both come from this one reading of the clock.
        Dim nowdt As Date = Date.Now

        ' DATE and TIME macro
        tpl.SetValue("DATE", nowdt.ToShortDateString)
        tpl.SetValue("TIME", nowdt.ToShortTimeString)
        ' COMPUTER-NAME and USER-NAME macro
        tpl.SetValue("COMPUTER-NAME", System.Environment.MachineName)
        tpl.SetValue("USER-NAME", System.Environment.UserName)

        ' environment variables, the names are prefixed with % and suffixed with % and converted to uppercase
        Dim entryVariables As System.Collections.IDictionary = Environment.GetEnvironmentVariables
        Dim entryVariablesEnumerator As System.Collections.IDictionaryEnumerator = entryVariables.GetEnumerator

        Do While entryVariablesEnumerator.MoveNext

            Dim entry As DictionaryEntry = CType(entryVariablesEnumerator.Current, DictionaryEntry)
            ' The name is uppercased and wrapped in percent signs, so a variable "Path" becomes
            ' the macro "%PATH%".
            tpl.SetValue("%" & entry.Key.ToString.ToUpper & "%", entry.Value.ToString)

        Loop

        ' highlited codemember macros

        ' MEMBER-NAME
        tpl.SetValue("MEMBER-NAME", CodeMember.Name)
        ' MEMBER-FULLNAME
        tpl.SetValue("MEMBER-FULLNAME", CodeMember.FullName)
        ' MEMBER-CREF
        tpl.SetValue("MEMBER-CREF", TopicNameResolver.GetCrefKey(CodeMember))

        ' INHERITED-COMMENT-MEMBER-CREF macro
        If InheritedComment.IsEmpty Then
            ' the inherited comment is empty
            tpl.SetValue("INHERITED-COMMENT-MEMBER-CREF", "")
        Else
            ' InheritedComment starts as a new CommentInfo, so IsEmpty can be called here unless
            ' the property was set to Nothing.
            tpl.SetValue("INHERITED-COMMENT-MEMBER-CREF", InheritedComment.Text)
        End If


        ' DECLARING-TYPE macros

        ' DECLARING-TYPE-NAME
        tpl.SetValue("DECLARING-TYPE-NAME", CodeMember.ParentName)
        ' DECLARING-TYPE-FULLNAME
        tpl.SetValue("DECLARING-TYPE-FULLNAME", CodeMember.ParentFullName)

        ' "T:" stays for every parent kind except namespace. A parent kind not listed below leaves
        ' DECLARING-TYPE-KIND unset by this method, but it still gets "T:".
        Dim crefTypePrefix As String = "T:"
        ' DECLARING-TYPE-KIND
        Select Case CodeMember.ParentKind

            ' A module is reported as a class.
            Case Global.EnvDTE.vsCMElement.vsCMElementClass, Global.EnvDTE.vsCMElement.vsCMElementModule

                tpl.SetValue("DECLARING-TYPE-KIND", "class")

            Case Global.EnvDTE.vsCMElement.vsCMElementInterface

                tpl.SetValue("DECLARING-TYPE-KIND", "interface")

            Case Global.EnvDTE.vsCMElement.vsCMElementStruct

                tpl.SetValue("DECLARING-TYPE-KIND", "structure")

            Case Global.EnvDTE.vsCMElement.vsCMElementEnum

                tpl.SetValue("DECLARING-TYPE-KIND", "enumeration")

            Case Global.EnvDTE.vsCMElement.vsCMElementNamespace

                tpl.SetValue("DECLARING-TYPE-KIND", "namespace")
                crefTypePrefix = "N:"

        End Select

        ' DECLARING-TYPE-CREF
        tpl.SetValue("DECLARING-TYPE-CREF", crefTypePrefix & CodeMember.ParentCrefId)

        ' DESCRIPTION-ATTRIBUTE macro
        Dim tempDescription As String = CodeMember.DescriptionText
        ' double the $ characters
        tempDescription = tempDescription.Replace("$", "$$")
        ' Only DESCRIPTION-ATTRIBUTE and TYPE-PARAMETERS get the dollar doubling, so "a$b" is
        ' stored as "a$$b". The other values are stored as they are.
        tpl.SetValue("DESCRIPTION-ATTRIBUTE", tempDescription)

        ' TYPE-PARAMETERS macro
        Dim tempTypeParameters As String = String.Empty
        Dim tempTypeParameter As ParamInfo
        For Each tempTypeParameter In CodeMember.GetTypeParamCollection

            ' An exception on one type parameter is swallowed and the loop goes on with the next
            ' one.
            Try

                ' The line break goes only between entries. Type parameters T and U give two
                ' lines, typeparam name="T" then typeparam name="U", with no trailing break.
                If tempTypeParameters.Length > 0 Then tempTypeParameters &= vbCrLf
                tempTypeParameters &= "<typeparam name=""" & tempTypeParameter.Name
                tempTypeParameters &= """></typeparam>"

            Catch

            End Try

        Next
        ' double the $ characters
        tempTypeParameters = tempTypeParameters.Replace("$", "$$")
        tpl.SetValue("TYPE-PARAMETERS", tempTypeParameters)

        ' the following macros are not used in the comment rules
        ' TYPE-NAME
        tpl.SetValue("TYPE-NAME", String.Empty)
        ' TYPE-FULLNAME
        tpl.SetValue("TYPE-FULLNAME", String.Empty)
        ' TYPE-CREF
        tpl.SetValue("TYPE-CREF", String.Empty)
        ' PARAMETERS
        tpl.SetValue("PARAMETERS", String.Empty)
        ' PROPERTY-GET-OR-SET
        tpl.SetValue("PROPERTY-GET-OR-SET", String.Empty)

    End Sub

#End Region

#Region " Friend methods "

    Friend Sub CopyTo(ByVal target As CommentRule)

        With target
            .IsProtected = IsProtected
            .CommentTemplate = CommentTemplate
            .Name = Name
            .NameCondition = NameCondition.Clone()
            .TypeCondition = TypeCondition.Clone()
            ' CodeMember is assigned after the conditions are cloned. Its setter then writes the
            ' member name into the target's own NameCondition, not into the shared original. The
            ' member reference itself is shared, and InheritedComment is not copied.
            .CodeMember = CodeMember
        End With

    End Sub

    ''' <summary>
    ''' Always builds a plain CommentRule, so the copy reports Kind "general" unless a derived class
    ''' overrides Clone.
    ''' </summary>
    Friend Overridable Function Clone() As CommentRule

        Dim copy As New CommentRule()
        CopyTo(copy)

        Return copy

    End Function

#End Region

#Region " XML methods "

    ''' <summary>
    ''' Stores the comment rule to XML element - usually the settings or project file.
    ''' </summary>
    ''' <param name="writer">Xml Text Writer Object.</param>

    Public Sub WriteXml(ByVal writer As System.Xml.XmlTextWriter)

        writer.WriteStartElement("comment_rule")

        ' The kind attribute lets Parse recreate the same derived class when the rule is loaded
        ' again.
        writer.WriteAttributeString("kind", Me.Kind)

        writer.WriteStartElement("protected")

        If Me.IsProtected = False Then

            writer.WriteString("no")

        Else

            writer.WriteString("yes")

        End If

        writer.WriteEndElement()

        writer.WriteStartElement("name")
        writer.WriteString(Me.Name)
        writer.WriteEndElement()

        writer.WriteStartElement("comment_template")
        writer.WriteString(Me.CommentTemplate)
        writer.WriteEndElement()

        writer.WriteStartElement("name_condition")
        NameCondition.WriteXml(writer)
        writer.WriteEndElement()

        writer.WriteStartElement("type_condition")
        TypeCondition.WriteXml(writer)
        writer.WriteEndElement()

        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Restores the comment rule from XML element - usually the settings or project file.
    ''' </summary>
    ''' <param name="node">XML Node Object.</param>

    Public Sub ReadXml(ByVal node As System.Xml.XmlNode)

        If Not node.Name.Equals("comment_rule") Then Exit Sub

        ' Only the exact text "yes" marks the rule protected. A missing element or any other text
        ' gives False.
        If node.Item("protected") IsNot Nothing AndAlso _
            node.Item("protected").InnerText.Equals("yes") Then

            Me.IsProtected = True

        Else

            Me.IsProtected = False

        End If

        ' The name, comment_template, name_condition and type_condition elements, each condition
        ' with a comment_condition child, are required. A missing one fails here.
        Me.Name = node.Item("name").InnerText
        Me.CommentTemplate = node.Item("comment_template").InnerText
        Me.NameCondition.ReadXml(node.Item("name_condition").Item("comment_condition"))
        Me.TypeCondition.ReadXml(node.Item("type_condition").Item("comment_condition"))

    End Sub

    ''' <summary>
    ''' Creates the instance according to Kind and restores the comment rule from XML element - usually the settings or project file.
    ''' </summary>
    ''' <param name="node">XML Node Object.</param>
    ''' <returns>The instance of CommentRule or any derived objects from CommentRule.</returns>

    Public Shared Function Parse(ByVal node As System.Xml.XmlNode) As CommentRule

        ' Callers get Nothing for any node that is not a comment_rule.
        If Not node.Name.Equals("comment_rule") Then Return Nothing

        Dim rule As CommentRule

        ' The kind attribute must be present, or reading its Value fails. Each Case builds a
        ' throwaway instance only to read its Kind. The first matching Case wins, and unknown
        ' kinds fall back to a plain CommentRule.
        Select Case node.Attributes.GetNamedItem("kind").Value

            Case New ClassCodeMember().Kind

                rule = New ClassCodeMember()

            Case New ConstructorCodeMember().Kind

                rule = New ConstructorCodeMember()

            Case New EventCommentTemplate().Kind

                rule = New EventCommentTemplate()

            Case New FieldCommentTemplate().Kind

                rule = New FieldCommentTemplate()

            Case New MethodCommentTemplate().Kind

                rule = New MethodCommentTemplate()

            Case New PropertyCommentTemplate().Kind

                rule = New PropertyCommentTemplate()

            Case New ParameterCommentTemplate().Kind

                rule = New ParameterCommentTemplate()

            Case Else

                rule = New CommentRule()

        End Select


        ' ReadXml fills the instance after its constructor has set the defaults, including both
        ' condition objects.
        rule.ReadXml(node)

        Return rule

    End Function

#End Region

#Region " Private vars "

    Private _isProtected As Boolean = False
    Private _codeMember As CodeMember2
    Private _inheritedComment As New CommentInfo
    Private _name As String
    Private _commentTemplate As String
    Private _nameCondition As CommentCondition
    Private _typeCondition As CommentCondition

#End Region

End Class
