Imports System.Text

#Region "Topics"

''' <summary>
''' Represents topic list and its helper functions.
''' </summary>
''' <remarks>This topic list fully supports topics, subtopics and classifications.</remarks>
Friend Class TopicCollection
    Implements IEnumerable(Of Topic2)
#Region " Fields "

    ''' <summary>
    ''' Shared empty sentinel. New collections point both dictionaries here until their first
    ''' AddTopic, so nothing may ever be added to it.
    ''' </summary>
    Private Shared s_dict As New Dictionary(Of String, Topic2)

    ''' <summary>
    '''   Topics by their id.
    ''' </summary>
    Private m_dict As Dictionary(Of String, Topic2) = s_dict
    ''' <summary>
    '''   Topics in the order of adding.
    ''' </summary>
    Private m_list As New List(Of KeyValuePair(Of String, Topic2))

    ' Stores pairs full name -> topic
    Private m_dict_ns As Dictionary(Of String, Topic2) = s_dict

#End Region 'fields

#Region " Properties "

    ''' <summary>
    ''' Level 1 parent for all children topics
    ''' </summary>
    ''' <value></value>
    Friend Property Parent() As Topic2
        Get
            Return Me.m_parent
        End Get
        Set(ByVal value As Topic2)
            ' Only topics already present are reparented here. AddTopic handles topics added
            ' later.
            Me.m_parent = value
            For Each t As Topic2 In Me
                t.Parent = value
            Next
        End Set
    End Property
    Private m_parent As Topic2

#End Region 'properties

#Region " FirstLevelClone "

    ''' <summary>
    ''' Deep clone. Keys and order are kept, and each topic clones its own children.
    ''' </summary>
    Friend Function Clone(ByVal projProfile As Settings.ProjectProfile) As TopicCollection

        Dim l As New TopicCollection

        For Each kv As KeyValuePair(Of String, Topic2) In Me.m_list
            l.AddTopic(kv.Value.Clone(projProfile), kv.Key)
        Next

        Return l

    End Function

#End Region

#Region " Serialize to xml "

    Friend Sub Xml_SerializeTopic(ByVal xmlTextWriter As System.Xml.XmlTextWriter)

        xmlTextWriter.WriteStartElement("topics")
        For Each t As Topic2 In Me
            t.Xml_Save(xmlTextWriter)
        Next
        xmlTextWriter.WriteEndElement()

    End Sub

    Friend Function Xml_SerializeTopic() As String

        Dim sb As New StringBuilder
        ' The writer reports UTF-8, so the XML declaration says utf-8 instead of the UTF-16 a
        ' plain StringWriter would report.
        Dim xmlTextWriter As New System.Xml.XmlTextWriter(New EncodingStringWriter(sb, Encoding.UTF8))
        xmlTextWriter.Formatting = System.Xml.Formatting.Indented
        xmlTextWriter.WriteStartDocument()

        Xml_SerializeTopic(xmlTextWriter)

        xmlTextWriter.Flush()
        xmlTextWriter.Close()
        Return sb.ToString
    End Function

    Friend Sub Xml_LoadTopics(ByVal xmlRootNode As System.Xml.XmlNode, ByVal projProfile As Settings.ProjectProfile)

        ' A root with any other name is ignored and nothing is added.
        If xmlRootNode.Name.Equals("topics") Then
            ' if root item is topics
            For Each n As System.Xml.XmlNode In xmlRootNode.ChildNodes ' iterate over the topic items
                Me.AddTopic(Topic2.Xml_Load(n, projProfile))
            Next

        End If

    End Sub

    Friend Sub Xml_DeserializeTopic(ByVal xmlString As String, ByVal projProfile As Settings.ProjectProfile)

        Dim topicsDocument As New System.Xml.XmlDocument()
        ' With no resolver, external DTDs and entities are not fetched while loading.
        topicsDocument.XmlResolver = Nothing
        topicsDocument.LoadXml(xmlString)
        ' xml document is topics
        Xml_LoadTopics(topicsDocument.DocumentElement, projProfile)

    End Sub

#End Region 'xml serialize

#Region " Topic management "

    Public Function ContainsFullName(ByVal key As String) As Boolean
        Return Me.m_dict_ns.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Throws KeyNotFoundException for an unknown name. Check ContainsFullName first.
    ''' </summary>
    Public Function GetByFullName(ByVal key As String) As Topic2
        Return Me.m_dict_ns.Item(key)
    End Function

    Public Function AddRange(ByVal tops As TopicCollection) As TopicCollection

        For Each kv As KeyValuePair(Of String, Topic2) In tops.m_list
            Me.AddTopic(kv.Value, kv.Key)
        Next

        Return Me

    End Function

    Public Sub AddTopic(ByVal t As Topic2)
        Me.AddTopic(t, t.Id)
    End Sub

    ''' <summary>
    ''' A duplicate id throws ArgumentException from m_dict.Add before the list is touched, so
    ''' the list and the id dictionary stay in step.
    ''' </summary>
    Public Sub AddTopic(ByVal t As Topic2, ByVal id As String)
        ' If the dictionary is still the shared one, create own instance
        '  on first call.
        If Me.m_dict Is s_dict Then
            Me.m_dict = New Dictionary(Of String, Topic2)
        End If
        ' Normally add topic to dictionary
        Me.m_dict.Add(id, t)

        ' Add the same object to list too
        Dim kvp As New KeyValuePair(Of String, Topic2)(id, t)
        Me.m_list.Add(kvp)

        Try
            ' Add topic reference to the dictionary by its full name
            If Me.m_dict_ns Is s_dict Then
                ' This means that the dictionary is not ready yet
                Me.m_dict_ns = New Dictionary(Of String, Topic2)
            End If

            ' A duplicate or Nothing full name is swallowed, so the first topic with a given
            ' full name is the one GetByFullName returns.
            Me.m_dict_ns.Add(t.FullName, t)

        Catch
            ' some namespace is doubled, does not add to dict
        End Try

        If Not Me.Parent Is Nothing Then
            t.Parent = Me.Parent
        End If

    End Sub

    ''' <summary>
    ''' Gets total count of topics in the list.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            ' Equals the list count because AddTopic updates both together.
            Return Me.m_dict.Count
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator(Of Topic2) Implements IEnumerable(Of Topic2).GetEnumerator
        Return New TopicCollection.TopicEnumerator(Me)

    End Function

    Private Function GetEnumeratorNonGeneric() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Class TopicEnumerator
        Implements IEnumerator(Of Topic2)
        Private m_LastIndex As Integer = 0
        Private m_topics As TopicCollection
        Private disposed As Boolean = False

        Public Sub New(ByVal topics As TopicCollection)
            m_topics = topics
        End Sub

        Public ReadOnly Property Current() As Topic2 Implements IEnumerator(Of Topic2).Current
            Get
                ' Uses the 1-based indexer. MoveNext increments first, so with 3 topics
                ' Current reads items 1, 2 and 3. Count is re-read on each step, so topics
                ' added during a loop are still visited.
                Return m_topics(m_LastIndex)
            End Get
        End Property

        Private ReadOnly Property Current1() As Object Implements IEnumerator.Current
            Get
                Return Me.Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            If m_LastIndex < m_topics.Count Then
                m_LastIndex += 1
                Return True
            Else
                Return False
            End If
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_LastIndex = 0
        End Sub

        ' Implementation of the IDisposable interface
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                If disposing Then
                    ' Call Dispose() on other objects owned by this instance.
                    '  there are not such objects
                End If
            End If
            Me.disposed = True
        End Sub


        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            System.GC.SuppressFinalize(Me)
        End Sub


    End Class

    Private Class EncodingStringWriter
        Inherits System.IO.StringWriter

        Public Sub New(ByVal sb As StringBuilder, ByVal encoding As Encoding)
            MyBase.New(sb)
            Me.encoding_ = encoding
        End Sub
        Private encoding_ As Encoding
        Public Overrides ReadOnly Property Encoding() As Encoding
            Get
                Return Me.encoding_
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Item(1) is the first topic added.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal index As Integer) As Topic2

        Get
            ' index is 1-based
            Return Me.m_list.Item(index - 1).Value
        End Get
    End Property


    Public Default ReadOnly Property Item(ByVal id As String) As Topic2
        Get
            Return Me.m_dict.Item(id) ' return topic object by its id
        End Get
    End Property

    Public Function TryGetValue(ByVal key As String, ByRef value As Topic2) As Boolean
        Return Me.m_dict.TryGetValue(key, value)
    End Function

    Public Function ContainsKey(ByVal key As String) As Boolean
        Return Me.m_dict.ContainsKey(key)
    End Function

    Public Overrides Function ToString() As String
        Return Me.m_list.ToString()
    End Function

    ''' <summary>
    ''' Every topic of the collection and of its subtrees, in pre-order. A topic that is already
    ''' in the result, such as the child of a topic that was flattened before, is added once.
    ''' </summary>
    Public Function Flatten() As TopicCollection
        Dim result As New TopicCollection
        For Each t As Topic2 In Me
            For Each subTopic As Topic2 In t.FlattenTopics(False)
                If Not result.ContainsKey(subTopic.Id) Then result.AddTopic(subTopic)
            Next
        Next
        Return result
    End Function

    Public Function SortTopics() As TopicCollection
        Try
            If Me.Count > 0 Then
                ' Every clone in the result uses the first topic's project profile.
                Dim kvp As KeyValuePair(Of String, Topic2) = Me.m_list(0)
                Dim projProfile As Settings.ProjectProfile = kvp.Value.ProjectProfile

                ' Returns a sorted copy and leaves this collection unchanged. Only this level
                ' is sorted, and the id and name dictionaries keep their keys.
                SortTopics = Me.Clone(projProfile)

                ' Sort items according to their title
                SortTopics.m_list.Sort(New TitleComparer)
            Else
                SortTopics = New TopicCollection
            End If
        Catch
            SortTopics = New TopicCollection
        End Try
    End Function

#End Region 'topic management

#Region " Title Comparer "
    Friend Class TitleComparer
        Implements IComparer(Of KeyValuePair(Of String, Topic2))

        ''' <summary>
        ''' Compares two topics by their titles.
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function Compare(ByVal x As KeyValuePair(Of String, Topic2), ByVal y As KeyValuePair(Of String, Topic2)) As Integer Implements IComparer(Of KeyValuePair(Of String, Topic2)).Compare
            Dim retval As Integer
            Try
                ' StrComp treats a Nothing title as an empty string. List.Sort is not stable,
                ' so topics with equal titles may change order.
                retval = StrComp(x.Value.Title, y.Value.Title)
            Catch
                retval = 0
            End Try

            Return retval
        End Function
    End Class

#End Region

End Class


#End Region ' topics
