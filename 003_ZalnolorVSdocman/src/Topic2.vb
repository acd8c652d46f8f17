' Models one node of a help topic tree. A node either wraps a code member, which then supplies its
' name, id, sort order and link, or is a custom topic with its own title, comment and generated
' id. Children live in a TopicCollection whose Parent setter links them back to this node. Titles
' are compiled in two steps: PrepareCompiledTitle stores template output that carries a level
' marker, and CompiledTitle puts the current level in place of that marker. Trees are written to
' XML by Xml_Save and read back by Xml_Load and Xml_LoadNode, and Clone copies them deeply.
Imports System.Text
Imports System.Text.RegularExpressions

#Region "Topic"

Partial Friend Class Topic2
#Region " Fields "

    ''' <summary>
    ''' Rebuilt by the Namespaces setter on every assignment. CheckNamespacePath only reaches it for
    ''' a pattern that is neither empty nor ".*", so the setter has already run by then.
    ''' </summary>
    Private m_namespaceRegex As Regex
    ''' <summary>
    ''' Written into the compiled title in place of the outline level, so that one compiled title
    ''' can serve any level the topic later gets.
    ''' </summary>
    Private Const NavRefLevelMark As String = "%OUT_LEV_MARK%"

    ''' <summary>Outline level of the topic.</summary>
    Private m_Level As Integer = 0
    Private m_ProjectProfile As Settings.ProjectProfile = Nothing ' The project profile member is used only in the root topic. Others must use the ProjectProfile property.
    Private m_isDefault As Boolean = False
    ''' <summary>
    ''' Used only when there is no code model, because the code model's sort order takes precedence
    ''' in SortOrder.
    ''' </summary>
    Private m_sortOrder As String = "100"
    Private m_namespacePlaceholder As Boolean
    Private m_namespaces As String = String.Empty
    Private m_isChapterWithoutText As Boolean = False
    Private m_topics As TopicCollection = New TopicCollection
    Private m_parent As Topic2
    Private m_title As String
    Private m_codeModel As CodeMember2 = Nothing
    Private m_CompiledTitle As String
    Private m_comment As LineList = New LineList
    Private m_id As String

#End Region 'fields

#Region " Properties "

    Friend Property Level() As Integer
        Get
            Return m_Level
        End Get
        Set(ByVal value As Integer)
            m_Level = value
        End Set
    End Property

    Friend ReadOnly Property ProjectProfile() As Settings.ProjectProfile
        Get
            ' The profile is taken lazily from the code model and cached in the field. A topic
            ' with neither a stored profile nor a code model returns Nothing.
            If m_ProjectProfile Is Nothing AndAlso Me.CodeModel IsNot Nothing Then
                m_ProjectProfile = Me.CodeModel.ProjectSettings
            End If
            Return m_ProjectProfile
        End Get
    End Property

    Friend Property IsDefault() As Boolean
        Get
            Return m_isDefault
        End Get
        Set(ByVal value As Boolean)
            m_isDefault = value
        End Set
    End Property

    Friend Property SortOrder() As String
        Get
            If Me.HasCodeModel Then
                Return Me.CodeModel.SortOrder
            End If
            Return m_sortOrder
        End Get
        Set(ByVal value As String)
            m_sortOrder = value
        End Set
    End Property

    Friend ReadOnly Property IsNamespacePlaceholder() As Boolean
        Get
            Return m_namespacePlaceholder
        End Get
    End Property

    ''' <summary>
    ''' Regular expression of the namespace paths allowed for this topic.
    ''' </summary>
    Friend Property Namespaces() As String
        Get
            Return m_namespaces
        End Get
        Set(ByVal value As String)
            m_namespaces = value
            ' Anchoring makes the pattern match the whole path. For example, "Foo\..*" matches
            ' "Foo.Bar" but not "X.Foo.Bar". An empty value becomes "\A(?:)\Z".
            value = "\A(?:" & value & ")\Z"
            m_namespaceRegex = New Regex(value, RegexOptions.Compiled)
        End Set
    End Property

    Friend ReadOnly Property CrefIndex() As Long
        Get
            If Me.HasCodeModel Then
                Return Me.CodeModel.CrefIndex
            End If
            ' Custom topics get an index from the shared name and index maps. An id not seen
            ' before gets the current count, so with 5 entries already stored it gets 5, and both
            ' maps are extended so the lookup works in either direction.
            Dim key As String = Me.Id
            Dim index As Integer
            If Not HelpSettings.IndexByName.TryGetValue(key, index) Then
                index = HelpSettings.IndexByName.Count
                HelpSettings.IndexByName.Add(key, index)
                HelpSettings.NameByIndex.Add(index, key)
            End If
            Return index
        End Get
    End Property

    Friend Property IsChapterWithoutText() As Boolean
        Get
            Return m_isChapterWithoutText
        End Get
        Set(ByVal value As Boolean)
            m_isChapterWithoutText = value
        End Set
    End Property

    Friend Property Topics() As TopicCollection
        Get
            If m_topics Is Nothing Then
                m_topics.Parent = Me
            End If
            Return m_topics
        End Get
        Set(ByVal value As TopicCollection)
            m_topics = value
            If value IsNot Nothing Then
                value.Parent = Me
            End If
        End Set
    End Property

    Friend Property Parent() As Topic2
        Get
            Return m_parent
        End Get
        Set(ByVal value As Topic2)
            m_parent = value
        End Set
    End Property

    Friend ReadOnly Property HasCodeModel() As Boolean
        Get
            Return Not Me.CodeModel Is Nothing
        End Get
    End Property

    Friend Property Title() As String
        Get
            Return m_title
        End Get
        Set(ByVal value As String)
            m_title = value
        End Set
    End Property

    Friend ReadOnly Property FullName() As String
        Get
            If Me.HasCodeModel Then
                Return Me.CodeModel.FullName
            End If
            Return Me.Title
        End Get
    End Property

    Friend Property CodeModel() As CodeMember2
        Get
            Return m_codeModel
        End Get
        Set(ByVal value As CodeMember2)
            m_codeModel = value
        End Set
    End Property

    Friend ReadOnly Property CompiledTitle() As String
        Get
            ' The level is read at call time. With a stored "Ch %OUT_LEV_MARK%" and Level 3, this
            ' returns "Ch 3". PrepareCompiledTitle must have stored a title first.
            Return m_CompiledTitle.Replace(NavRefLevelMark, Me.Level.ToString())
        End Get
    End Property

    Friend Property Comment() As LineList
        Get
            Return m_comment
        End Get
        Set(ByVal value As LineList)
            m_comment = value
        End Set
    End Property

    Friend ReadOnly Property IsProcessed() As Boolean
        Get
            If Me.IsNamespacePlaceholder Then
                Return False
            End If
            ' Placeholders are never processed. A custom topic always is, and a code topic is
            ' unless its member is an enum item.
            Return Not Me.HasCodeModel OrElse Not Me.CodeModel.IsEnumItem
        End Get
    End Property

    Friend ReadOnly Property EncodedLink() As String
        Get
            If Me.HasCodeModel Then
                Return Me.CodeModel.EncodedLink
            End If
            Return TopicNameResolver.GetCustomTopicFileNameByConvention(Me)
        End Get
    End Property

    Friend ReadOnly Property Id() As String
        Get
            If Me.HasCodeModel Then
                Return Me.CodeModel.UniqueCrefId
            End If
            ' The random id is made once and kept in m_id, so later reads return the same "Y:"
            ' value. Xml_Save writes it without that prefix.
            If m_id Is Nothing OrElse m_id.Length = 0 Then
                m_id = Guid.NewGuid().ToString("N")
            End If
            Return "Y:" & m_id
        End Get
    End Property

#End Region 'properties

#Region " Constructors "

    Public Sub New(ByVal cm As CodeMember2)
        If Not cm Is Nothing Then
            CodeModel = cm
            ' A namespace is titled by its full name and any other member by its short name. When
            ' cm is Nothing, title and code model both stay unset.
            If Not TypeOf cm Is NamespaceDocElement Then
                Title = cm.Name
            Else
                Title = cm.FullName
            End If
        End If

    End Sub

    ''' <summary>Creates new topic.</summary>
    ''' <param name="title">Title of new topic</param>
    ''' <param name="id">Id of new toppic.</param>
    ''' <param name="comment">Comment object</param>
    ''' <param name="isChapterWithoutText">Set to true to mark this topic as empty chapter</param>
    ''' <param name="isNamespacePlaceholder">Set to true to mark this topic as placeholder for namespaces</param>
    Public Sub New(ByVal title As String, ByVal id As String, ByVal comment As LineList, ByVal isChapterWithoutText As Boolean, ByVal isNamespacePlaceholder As Boolean, ByVal projProfile As Settings.ProjectProfile)
        Me.Title = title
        m_id = id
        Me.Comment = comment
        Me.IsChapterWithoutText = isChapterWithoutText
        m_namespacePlaceholder = isNamespacePlaceholder
        ' Going through the setter builds the anchored regex even for the empty pattern.
        Me.Namespaces = String.Empty
        Me.m_ProjectProfile = projProfile
    End Sub

    ''' <summary>
    ''' Creates an empty topic. Used by cloning.
    ''' </summary>
    Private Sub New()
    End Sub

#End Region 'constructors

#Region " Other Methods "

    Friend Sub PrepareCompiledTitle(ByVal repository As CommentRepository, ByVal context As TemplateExpander)
        If Me.IsProcessed Then
            Dim l As Integer = Me.Level
            ' Level -1 tells CompileTopicTitle to put the marker instead of a number. The real
            ' level is restored afterwards, so callers never see -1.
            Me.Level = -1
            ' The navreflevelmark constant (%OUT_LEV_MARK%) will be replaced by the real 
            '  outline level string in runtime.
            Me.m_CompiledTitle = Me.CompileTopicTitle(repository, context)
            Me.Level = l
        End If


    End Sub

    ''' <summary>
    ''' Compiles the title of the topic. Returns Nothing if the topic is not processed.
    ''' </summary>
    ''' <param name="repository"></param>
    ''' <param name="context"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CompileTopicTitle(ByVal repository As CommentRepository, ByVal context As TemplateExpander) As String
        If Me.IsProcessed Then
            ' -1 is the sentinel that PrepareCompiledTitle sets. Any other value, including 0, is
            ' written as a literal number.
            If Me.Level = -1 Then
                context.SetValue("TOPIC-OUTLINE-LEVEL", NavRefLevelMark)
            Else
                context.SetValue("TOPIC-OUTLINE-LEVEL", Me.Level.ToString)
            End If

            ' Refers to Title property if CodeElement is not assigned but do not
            '  update public property with compilery result
            If Not Me.CodeModel Is Nothing Then
                ' A code topic compiles through its member, and a custom topic compiles through
                ' CompileTitleText. If the topic is not processed, neither branch runs and the
                ' function returns Nothing.
                Return Me.CodeModel.Compile(context)
            Else
                Return Me.CompileTitleText(repository, context)
            End If

        End If
    End Function

    ''' <summary>
    ''' Queries if topic applies for namespace path. Here is namespace path
    '''  compared with Namespaces property which stores allowed namespaces
    '''  paths for current topic. Regular expression matching is used.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function CheckNamespacePath(ByVal path As String) As Boolean

        ' A Nothing, empty or ".*" pattern accepts every path without touching the regex.
        If Not Me.Namespaces Is Nothing Then
            If Me.Namespaces.Length = 0 OrElse Me.Namespaces.Equals(".*") Then ' optimization
                Return True
            End If
        Else
            Return True
        End If

        Return Me.m_namespaceRegex.IsMatch(path)

    End Function

    ''' <summary>
    ''' Returns a flat list of this topic and all its descendant topics.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FlattenTopics(ByVal processedOnly As Boolean) As TopicCollection
        ' This collects the same instances, not copies, in pre-order: the
        ' topic first, then each subtree. Ids must be unique within the subtree, or AddTopic
        ' throws on the duplicate.
        Dim newTopics As New TopicCollection

        ' When processedOnly is set, an unprocessed topic is left out, but its children are still
        ' visited and can be included.
        If processedOnly Then
            If Me.IsProcessed Then
                newTopics.AddTopic(Me)
            End If
        Else
            newTopics.AddTopic(Me)
        End If
        For Each oldTopic As Topic2 In Me.Topics
            newTopics.AddRange(oldTopic.FlattenTopics(processedOnly))
        Next

        Return newTopics
    End Function

    Friend Sub Clone(ByVal t As Topic2, ByVal projProfile As Settings.ProjectProfile)

        ' When no profile is given, the source's own profile is used for the copy and for all
        ' cloned descendants.
        If projProfile Is Nothing Then
            projProfile = Me.ProjectProfile
        End If

        With t
            .Title = Me.Title
            .CodeModel = Me.CodeModel
            .Comment = Me.Comment
            .IsChapterWithoutText = Me.IsChapterWithoutText
            .IsDefault = Me.IsDefault
            .m_namespacePlaceholder = Me.m_namespacePlaceholder
            ' The setter builds a fresh regex, but the source's regex then replaces it a few lines
            ' below.
            .Namespaces = Me.Namespaces
            ' The clone gets the source's parent, so it sits beside the original rather than under
            ' it.
            .Parent = Me.Parent
            .m_CompiledTitle = Me.m_CompiledTitle
            .m_namespaceRegex = Me.m_namespaceRegex
            ' Children are cloned recursively through the collection. Assigning them via the
            ' Topics setter makes each child's Parent point to t.
            .Topics = Me.Topics.Clone(projProfile)
            ' Copying the raw id keeps the same "Y:" id for custom topics. That is why a clone and
            ' its original cannot share one TopicCollection.
            .m_id = Me.m_id
            .m_ProjectProfile = projProfile
        End With
    End Sub

    ''' <summary>
    ''' Creates full copy of the original Topic including the child topics.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Overridable Function Clone(ByVal projProfile As Settings.ProjectProfile) As Topic2
        ' Inside the function, Clone names the return value. The two-argument call below therefore
        ' resolves to the Sub overload that fills it in. Level is not copied and stays 0.
        Clone = New Topic2 ' does not copy ProjectProfile
        Clone(Clone, projProfile)
    End Function

    ''' <summary>
    ''' For example, "My Topic-1" becomes "My_Topic-1", then "My_Topic1" once the dash is dropped,
    ''' and finally "my_topic1".
    ''' </summary>
    Friend Shared Function StripTopicName(ByVal name As String) As String

        Dim sb As New StringBuilder
        ' first replac all spaces to _
        name = name.Replace(" ", "_")
        For Each c As Char In name
            ' if char is letter (any culture) or '_' then append
            If Char.IsLetterOrDigit(c) OrElse c = "_"c Then sb.Append(c)
        Next

        ' Lowercasing uses the current culture, as String.ToLower does without arguments.
        Return sb.ToString().ToLower()
    End Function

    ''' <summary>
    ''' References follow the collection's enumeration order, one per topic and without descending
    ''' into subtopics.
    ''' </summary>
    Friend Shared Function CreateReferences(ByVal topics As TopicCollection, ByVal repository As CommentRepository) As EntryCollection
        Dim references As New EntryCollection
        For Each t As Topic2 In topics
            references.Add(New DocReference(t, repository, Nothing))
        Next
        Return references
    End Function

    ''' <summary>
    ''' Finds the first default topic in the tree.
    ''' </summary>
    Friend Shared Function FindDefaultTopic(ByVal topics As TopicCollection) As Topic2
        For Each t As Topic2 In topics
            ' Only processed topics are searched, so a placeholder marked as default is never
            ' returned. Each top-level tree is scanned in pre-order before the next one.
            For Each subTopic As Topic2 In t.FlattenTopics(True)
                If subTopic.IsDefault Then
                    Return subTopic
                End If
            Next
        Next
        Return Nothing
    End Function

#End Region 'methods

#Region " Xml "

    Friend Sub Xml_Save(ByVal xmlTextWriter As System.Xml.XmlTextWriter)
        xmlTextWriter.WriteStartElement("topic")

        ' A placeholder is written as "placeholder" even if it is also marked as an empty chapter.
        ' Xml_LoadNode maps each type string back to its flag.
        xmlTextWriter.WriteStartElement("type")
        If Me.IsNamespacePlaceholder Then
            xmlTextWriter.WriteString("placeholder")
        ElseIf Me.IsChapterWithoutText Then
            xmlTextWriter.WriteString("empty-chapter")
        Else
            xmlTextWriter.WriteString("normal")
        End If
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("is-default")
        If Me.IsDefault Then
            xmlTextWriter.WriteString("yes")
        Else
            xmlTextWriter.WriteString("no")
        End If
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("name")
        xmlTextWriter.WriteString(Me.Title)
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("id")
        ' The first two characters are dropped. For a custom topic this removes "Y:", and
        ' Xml_LoadNode stores the rest in m_id, so Id yields the same value again after loading.
        xmlTextWriter.WriteString(Me.Id.Substring(2))
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("comment")
        Dim commentText As String = Me.Comment.Join(vbCrLf)
        ' CDATA cannot contain its own end marker
        commentText = commentText.Replace("]]>", "vsdocman_escaped2_]_]_>")
        xmlTextWriter.WriteCData(commentText)
        xmlTextWriter.WriteEndElement()

        xmlTextWriter.WriteStartElement("namespaces")
        xmlTextWriter.WriteString(Me.Namespaces)
        xmlTextWriter.WriteEndElement()

        ' Children are nested inside this topic's element, so the XML mirrors the tree.
        Me.Topics.Xml_SerializeTopic(xmlTextWriter)

        xmlTextWriter.WriteEndElement()
    End Sub

    Friend Sub Xml_LoadNode(ByVal node As System.Xml.XmlNode)
        If node.Name.Equals("topic") Then
            Dim commentText As String
            Dim commentNode As System.Xml.XmlNode
            ' "normal" and unknown types set no flag, so the flags keep whatever the constructor
            ' gave them.
            Dim topicType As String = node("type").InnerText
            If topicType = "placeholder" Then
                m_namespacePlaceholder = True
            ElseIf topicType = "empty-chapter" Then
                Me.IsChapterWithoutText = True
            End If

            If node("is-default").InnerText.Equals("yes") Then
                Me.IsDefault = True
            Else
                Me.IsDefault = False
            End If

            Me.Title = node("name").InnerText
            m_id = node("id").InnerText

            commentNode = node("comment")
            ' Only a single CDATA child is unescaped, reversing the replacement made in Xml_Save.
            ' Any other content is taken as plain inner text.
            If commentNode.ChildNodes.Count = 1 AndAlso commentNode.FirstChild.NodeType = System.Xml.XmlNodeType.CDATA Then
                commentText = commentNode.FirstChild.InnerText
                commentText = commentText.Replace("vsdocman_escaped2_]_]_>", "]]>")
            Else
                commentText = commentNode.InnerText
            End If
            Me.Comment = LineList.FromText(commentText)

            ' Assigning through the setter also rebuilds the namespace regex from the loaded
            ' pattern.
            Me.Namespaces = node("namespaces").InnerText
            Me.Topics = New TopicCollection
            ' Children are loaded into a new collection with this topic's profile: the one given
            ' to Xml_Load, or one derived from the code model.
            Me.Topics.Xml_LoadTopics(node("topics"), Me.ProjectProfile)
        End If
    End Sub

    Friend Shared Function Xml_Load(ByVal node As System.Xml.XmlNode, ByVal projProfile As Settings.ProjectProfile) As Topic2
        If node.Name.Equals("topic") Then
            ' A custom topic shell is created first, so Id stays "Y:"-based, and its fields are
            ' filled from the node. Any element other than "topic" yields Nothing.
            Dim t As New Topic2(String.Empty, String.Empty, New LineList, False, False, projProfile)
            t.Xml_LoadNode(node)
            Return t
        End If
        Return Nothing
    End Function

#End Region 'xml

End Class

#End Region ' Topic
