' Holds one comment-generation profile and turns a code member into lines of XML documentation.
' GetComment first tries to reuse a comment inherited from base types or implemented interfaces,
' loading their members into the member's CommentRepository through the recursive LoadBase walks.
' Otherwise it asks the ordered rule list for the first rule that applies, and falls back to an
' empty summary block. WordWrapComments normalizes inherited comments by reordering the XML
' sections and wrapping lines to the user's width. The repository's IsEnabled flag is shared
' state: LoadInheritedComment sets it only for the duration of a lookup, and GetComment skips
' inheritance while it is set. CopyTo, Clone, WriteXml and ReadXml copy and persist the common
' comments, the inherit switch and the rules, but not the parent link.
Imports System.Xml
Imports EnvDTE
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' Settings can be chained through InheritedSettings, but the parent is only passed on to rules in
''' GetComment and is never read directly here.
''' </summary>
Friend Class CommentSettings2
    ''' <summary>
    ''' Reset at the start of every GetComment and handed to each rule, so rules see the inherited
    ''' comment even when TryInherit is off or the comment was not returned directly.
    ''' </summary>
    Private m_inheritedComment As CommentInfo = New CommentInfo()
    Private m_parent As CommentSettings2
    Private m_rules As CommentRuleList = New CommentRuleList()
    ''' <summary>
    ''' When True, a non-empty inherited comment is returned as it is and the rules are not run.
    ''' </summary>
    Private m_tryInheritComments As Boolean = True
    Private m_commonComments As String = String.Empty

    Public Const CursorPlaceholder As String = "@CURSSSOR@"


    Public Sub New()
    End Sub

    Public Property InheritedSettings() As CommentSettings2
        Get
            Return Me.m_parent
        End Get
        Set(ByVal value As CommentSettings2)
            Me.m_parent = value
        End Set
    End Property


    Public Property Rules() As CommentRuleList
        Get
            Return Me.m_rules
        End Get
        Set(ByVal value As CommentRuleList)
            Me.m_rules = value
        End Set
    End Property

    Public Property TryInherit() As Boolean
        Get
            Return Me.m_tryInheritComments
        End Get
        Set(ByVal value As Boolean)
            Me.m_tryInheritComments = value
        End Set
    End Property

    Public Property CommonComments() As String
        Get
            Return Me.m_commonComments
        End Get
        Set(ByVal value As String)
            Me.m_commonComments = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the first of three results: a non-empty inherited comment (when TryInherit is on and
    ''' no lookup is in progress), the output of the first rule whose IsValid is True, or a
    ''' three-line summary block with an empty middle line.
    ''' </summary>
    Public Function GetComment(ByVal codeMember As CodeMember2) As LineList

        'Nacteni komentaru
        m_inheritedComment = New CommentInfo()
        ' An exception from the inheritance lookup, such as malformed XML reaching
        ' WordWrapComments, leaves m_inheritedComment as the fresh empty CommentInfo, so the rules
        ' still run without inherited text.
        Try
            ' IsEnabled is True only while LoadInheritedComment is resolving a comment, so any
            ' GetComment made while the flag is set goes straight to the rules instead of starting
            ' another lookup.
            If Not codeMember.Repository.IsEnabled Then
                m_inheritedComment = LoadInheritedComment(codeMember)
                If Me.TryInherit AndAlso Not m_inheritedComment.IsEmpty Then
                    Return m_inheritedComment.XmlComment
                End If
            End If
            ' V případě chyby pokračuji načtením vlastních komentářů
        Catch
        End Try

        'Priprava komentovacich pravidel
        Dim i As Integer
        ' Rules are indexed from 1 to Count and order matters: the first valid rule wins and the
        ' rules after it are not consulted.
        For i = 1 To Me.Rules.Count
            Dim rule As CommentRule = Me.Rules(i)
            ' The rule is configured in place before IsValid because validity depends on the
            ' member and the inherited comment; these values stay set on the shared rule object
            ' after the call.
            rule.CodeMember = codeMember
            rule.InheritedComment = m_inheritedComment
            If rule.IsValid() Then
                ' Zpracování komentáře dle pravidel
                Dim comment As String = rule.GenerateComment(Me.CommonComments, Me.InheritedSettings)
                ' Only one leading line feed is removed, so a comment starting with vbLf loses
                ' that empty first line; a leading CR LF pair starts with CR and is left
                ' untouched.
                If comment.StartsWith(vbLf) Then
                    comment = comment.Substring(vbLf.Length)
                End If
                Return LineList.FromText(comment)
            End If
        Next
        Dim defaultComments As LineList = New LineList()
        defaultComments.Add("<summary>")
        defaultComments.Add(String.Empty)
        defaultComments.Add("</summary>")
        Return defaultComments
    End Function


    ''' <summary>
    ''' Only methods, properties and events get an inherited comment; any other member gets an empty
    ''' CommentInfo. Operator members are MethodMembers and take the method branch, while properties
    ''' and events both take the property branch.
    ''' </summary>
    Private Function LoadInheritedComment(ByVal codeMember As CodeMember2) As CommentInfo
        Dim result As CommentInfo = New CommentInfo

        If TypeOf codeMember Is MethodMember _
          OrElse TypeOf codeMember Is PropertyDocumenter _
          OrElse TypeOf codeMember Is EventMember Then
            ' Base members are preloaded only when the parent is a code type; otherwise
            ' GetInheritedComment runs against whatever the repository already holds.
            If codeMember.ParentElement.IsCodeType Then
                If Not TypeOf codeMember Is MethodMember Then
                    Me.LoadBaseProperties(codeMember.ParentElement, codeMember.Repository)
                Else
                    Me.LoadBaseMethods(codeMember.ParentElement, codeMember.Repository)
                End If
            End If
            'Toto je metoda zdedit komentar
            codeMember.Repository.IsEnabled = True
            Try
                ' The inner Finally calls Release as soon as the lookup ends and before word
                ' wrapping, whether or not GetInheritedComment succeeded.
                Try
                    result = codeMember.GetInheritedComment()
                Finally
                    codeMember.Repository.Release()
                End Try
                ' Only results flagged IsInherited are reformatted, and the member's FileNames are
                ' passed as the default see-also source for include resolution; other results keep
                ' their stored line layout.
                If Not result.IsEmpty AndAlso result.IsInherited Then
                    result.XmlComment = Me.WordWrapComments(result.XmlComment, codeMember.FileNames, codeMember.Repository.Preferences)
                End If
            Finally
                codeMember.Repository.IsEnabled = False
            End Try
        End If

        Return result
    End Function

    ''' <summary>
    ''' Walks the type hierarchy depth first: the element's own methods are registered, then each
    ''' base is visited, then each implemented interface for classes and structs. An external
    ''' element ends the walk at that point, so it contributes nothing unless GetImportedElement
    ''' swapped it for a non-external match. Interfaces and other kinds reach the Case Else exit
    ''' after their bases have been visited.
    ''' </summary>
    Private Sub LoadBaseMethods(ByVal element As CodeElement, ByVal repository As CommentRepository)
        If element.InfoLocation = vsCMInfoLocation.vsCMInfoLocationExternal Then
            Exit Sub
        End If

        repository._fileRegistry.AddProjectItem(element.ProjectItem)

        repository.ProcessMethodMembers(element)

        Dim baseNav As CodeElement
        For Each baseNav In (CType(element, CodeType)).Bases
            baseNav = GetImportedElement(baseNav)
            LoadBaseMethods(baseNav, repository)
        Next

        Dim cdImplementedInterfaces As EnvDTE.CodeElements
        Select Case element.Kind
            Case vsCMElement.vsCMElementClass
                cdImplementedInterfaces = (CType(element, CodeClass)).ImplementedInterfaces
            Case vsCMElement.vsCMElementStruct
                cdImplementedInterfaces = (CType(element, CodeStruct)).ImplementedInterfaces
            Case Else
                Exit Sub
        End Select
        Dim implInterfacesNav As CodeElement
        For Each implInterfacesNav In cdImplementedInterfaces
            implInterfacesNav = GetImportedElement(implInterfacesNav)
            LoadBaseMethods(implInterfacesNav, repository)
        Next

    End Sub

    ''' <summary>
    ''' Same walk as LoadBaseMethods but feeds ProcessPropertyMembers; a change to the traversal
    ''' order or exit rules in one needs the same change in the other.
    ''' </summary>
    Private Sub LoadBaseProperties(ByVal element As CodeElement, ByVal repository As CommentRepository)
        If element.InfoLocation = vsCMInfoLocation.vsCMInfoLocationExternal Then
            Exit Sub
        End If

        repository._fileRegistry.AddProjectItem(element.ProjectItem)

        repository.ProcessPropertyMembers(element)

        Dim baseNav As CodeElement
        For Each baseNav In (CType(element, CodeType)).Bases
            baseNav = GetImportedElement(baseNav)
            LoadBaseProperties(baseNav, repository)
        Next

        Dim cdImplementedInterfaces As EnvDTE.CodeElements
        Select Case element.Kind
            Case vsCMElement.vsCMElementClass
                cdImplementedInterfaces = (CType(element, CodeClass)).ImplementedInterfaces
            Case vsCMElement.vsCMElementStruct
                cdImplementedInterfaces = (CType(element, CodeStruct)).ImplementedInterfaces
            Case Else
                Exit Sub
        End Select

        Dim implInterfacesNav As CodeElement
        For Each implInterfacesNav In cdImplementedInterfaces
            implInterfacesNav = GetImportedElement(implInterfacesNav)
            LoadBaseProperties(implInterfacesNav, repository)
        Next
    End Sub

    ''' <summary>
    ''' For an external element, scans the collection containing it and returns the first entry with
    ''' the same FullName. Non-external elements, a failed search or any exception return the
    ''' element unchanged.
    ''' </summary>
    Private Function GetImportedElement(ByVal element As CodeElement) As CodeElement
        Try
            If element.InfoLocation = vsCMInfoLocation.vsCMInfoLocationExternal Then
                'Hledani jiz importovaneho elementu
                Dim baseNav As CodeElement
                For Each baseNav In element.Collection
                    If baseNav.FullName.Equals(element.FullName) Then
                        Return baseNav
                    End If
                Next
            End If
        Catch
        End Try
        Return element
    End Function

    ''' <summary>
    ''' Builds one parameter's comment from the first ParameterCommentTemplate whose IsValid holds
    ''' for this parameter and member. Other rule types are skipped, no inherited settings are
    ''' passed, and an empty string means no template applied.
    ''' </summary>
    Public Function GetDocumentComment(ByVal parameter As ParamInfo, ByVal member As CodeMember2) As String
        Dim i As Integer
        For i = 1 To Me.Rules.Count
            If TypeOf Me.Rules(i) Is ParameterCommentTemplate Then
                Dim rule As ParameterCommentTemplate = CType(Me.Rules(i), ParameterCommentTemplate)
                rule.CurrentParameter = parameter
                rule.CodeMember = member
                If rule.IsValid() Then
                    Dim comment As String = rule.GenerateComment(Me.CommonComments, Nothing)
                    If comment.StartsWith(vbLf) Then
                        comment = comment.Substring(vbLf.Length)
                    End If
                    ' The parameter note is prepended only after the leading line feed has been
                    ' stripped from the generated text.
                    comment = rule.GetParameterNote() & comment
                    Return comment
                End If

            End If

        Next
        Return String.Empty
    End Function


    ''' <summary>
    ''' Rebuilds a comment in a fixed section order (summary, every param, remarks, returns, value,
    ''' then all remaining top-level nodes in their original order) and then wraps it to
    ''' Preferences.wordWrapLength. Only the first summary, remarks, returns and value are pulled
    ''' forward; a second one stays in the tree and is output later by the closing loop.
    ''' </summary>
    Private Function WordWrapComments(ByVal comments As LineList, ByVal defaultSeeAlso As String, _
      ByVal userPreferences As Preferences) As LineList

        Dim result As String

        Dim docXml As String
        docXml = "<doc>"
        ' Lines are joined with no separator and wrapped in a temporary doc root so the fragment
        ' parses as one document; LoadXml throws on a fragment that is not well-formed.
        For Each s As String In comments
            docXml += s
        Next
        docXml += "</doc>"

        Dim see As DocumentIncluder = New DocumentIncluder()
        docXml = see.ResolveIncludes(docXml, defaultSeeAlso)

        result = String.Empty
        Dim xmlDocComments As XmlDocument = New XmlDocument()
        xmlDocComments.LoadXml(docXml)
        Dim parent As XmlNode
        Dim node As XmlNode
        Dim elementName As String
        elementName = "summary"
        ' Example: <summary>Adds.</summary> becomes the three lines <summary>, Adds. and
        ' </summary> joined with CR LF, and the node is then removed so the closing loop does not
        ' output it again.
        node = xmlDocComments.SelectSingleNode("/doc/" & elementName)
        If Not node Is Nothing Then
            If result.Length > 0 Then result &= vbCrLf
            result &= "<" & elementName & ">" & vbCrLf
            result &= node.InnerXml()
            result &= vbCrLf & "</" & elementName & ">"

            'Vyjmuti 'summary' ze struktury
            parent = node.ParentNode
            parent.RemoveChild(node)
        End If

        'Ziskani parametru
        Dim paramNodes As XmlNodeList
        ' GetElementsByTagName matches param elements at any depth, not only direct children of
        ' doc; the closing loop skips only direct param children because those were already
        ' written here.
        paramNodes = xmlDocComments.DocumentElement.GetElementsByTagName("param")
        Dim xnode As XmlNode
        For Each xnode In paramNodes
            node = xnode
            If result.Length > 0 Then result &= vbCrLf
            result &= node.OuterXml
        Next

        elementName = "remarks"
        node = xmlDocComments.SelectSingleNode("/doc/" & elementName)
        If Not node Is Nothing Then
            If result.Length > 0 Then result &= vbCrLf
            result &= "<" & elementName & ">" & vbCrLf
            result &= node.InnerXml()
            result &= vbCrLf & "</" & elementName & ">"

            'Vyjmuti 'remarks' ze struktury
            parent = node.ParentNode
            parent.RemoveChild(node)
        End If

        elementName = "returns"
        node = xmlDocComments.SelectSingleNode("/doc/" & elementName)
        If Not node Is Nothing Then
            If result.Length > 0 Then result &= vbCrLf
            result &= "<" & elementName & ">" & vbCrLf
            result &= node.InnerXml()
            result &= vbCrLf & "</" & elementName & ">"

            'Vyjmuti 'returns' ze struktury
            parent = node.ParentNode
            parent.RemoveChild(node)
        End If

        elementName = "value"
        node = xmlDocComments.SelectSingleNode("/doc/" & elementName)
        If Not node Is Nothing Then
            If result.Length > 0 Then result &= vbCrLf
            result &= "<" & elementName & ">" & vbCrLf
            result &= node.InnerXml()
            result &= vbCrLf & "</" & elementName & ">"

            'Vyjmuti 'value' ze struktury
            parent = node.ParentNode
            parent.RemoveChild(node)
        End If

        ' Everything still under doc, including other tags such as example and any bare text, is
        ' copied through unchanged by OuterXml.
        For Each node In xmlDocComments.DocumentElement.ChildNodes
            If node.Name = "param" Then
                ' jiz neresim
                Continue For
            End If

            If result.Length > 0 Then result &= vbCrLf
            result &= node.OuterXml
        Next
        Dim wrapper As Zalnolor.CommentEditor.WordWrapper = New Zalnolor.CommentEditor.WordWrapper()

        ' A width of zero or less turns wrapping off and returns the reordered text split into
        ' lines.
        If userPreferences.wordWrapLength <= 0 Then
            Return LineList.FromText(result)
        End If
        ' The text is converted to the editor's string collection, wrapped in XML comment style
        ' and converted back to a line list.
        Dim commentToWordWrap As Zalnolor.CommentEditor.StringCollection = ListMemberConverter.ToStringCollection(LineList.FromText(result))
        commentToWordWrap = wrapper.MakeWordWrapping(commentToWordWrap, userPreferences.wordWrapLength, Zalnolor.CommentEditor.CommentStyle.Xml)
        Return ListMemberConverter.ToStringList(commentToWordWrap)
    End Function


    ''' <summary>
    ''' Replaces the target's rule list with clones of each rule, so later edits to one object's
    ''' rules do not affect the other; InheritedSettings is not copied, and the target's parent link
    ''' stays as it was.
    ''' </summary>
    Friend Sub CopyTo(ByVal target As CommentSettings2)
        target.CommonComments = Me.CommonComments
        target.TryInherit = Me.TryInherit
        target.Rules = New CommentRuleList
        Dim rule As CommentRule
        For Each rule In Me.Rules
            target.Rules.Add(rule.Clone())
        Next
    End Sub

    ''' <summary>
    ''' The clone starts out with no parent link.
    ''' </summary>
    Friend Function Clone() As CommentSettings2
        Dim result As New CommentSettings2()
        Me.CopyTo(result)
        Return result
    End Function

    ''' <summary>
    ''' Writes a comment_setting element that holds common_comments, try_inherit as yes or no, and
    ''' the rules written by CommentRuleList; the id attribute is written only when id is non-empty.
    ''' ReadXml expects this same layout.
    ''' </summary>
    Friend Function WriteXml(ByVal w As XmlTextWriter, ByVal id As String) As String
        Dim result As String

        w.WriteStartElement("comment_setting")
        If id.Length > 0 Then
            w.WriteAttributeString("id", id)
        End If

        'Uložení komentáře do 
        w.WriteStartElement("common_comments")
        w.WriteString(Me.CommonComments)
        w.WriteEndElement() 'common_comments

        'Uložení komentáře do 
        w.WriteStartElement("try_inherit")
        If Not Me.TryInherit Then
            w.WriteString("no")
        Else
            w.WriteString("yes")
        End If
        w.WriteEndElement() 'try_inherit

        Me.Rules.WriteXml(w)

        w.WriteEndElement() 'comment_setting

        Return result
    End Function

    ''' <summary>
    ''' A node that is Nothing or not named comment_setting is ignored and the current values are
    ''' kept. try_inherit counts as True only for the exact text yes, so Yes or an empty value reads
    ''' as False. A missing common_comments or try_inherit child makes the indexer return Nothing,
    ''' and reading its InnerText throws.
    ''' </summary>
    Public Sub ReadXml(ByVal dataDocumentNode As XmlNode)
        If (Not dataDocumentNode Is Nothing) AndAlso (dataDocumentNode.Name.Equals("comment_setting")) Then
            Me.CommonComments = dataDocumentNode("common_comments").InnerText
            Me.TryInherit = dataDocumentNode("try_inherit").InnerText.Equals("yes")
            Me.Rules = New CommentRuleList()
            Me.Rules.ReadXml(dataDocumentNode("rules"))
        End If
    End Sub

End Class
