''' <summary>
''' Collection of comment rules.
''' </summary>
Friend Class CommentRuleList
    Implements System.Collections.Generic.IEnumerable(Of CommentRule)

#Region " Public methods "

    ''' <summary>
    ''' Stores the comment rules to XML element - usually the settings or project file.
    ''' </summary>
    ''' <param name="writer">Xml Text Writer Object.</param>

    Sub WriteXml(ByVal writer As System.Xml.XmlTextWriter)

        ' Writes one comment_rule element per rule inside this element, in list order. This is the
        ' shape ReadXml expects.
        writer.WriteStartElement("rules")

        Dim rule As CommentRule
        For Each rule In Me

            rule.WriteXml(writer)

        Next

        writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Restore the comment rules from XML element - usually the settings or project file.
    ''' </summary>
    ''' <param name="node">XML Node Object.</param>

    Sub ReadXml(ByVal node As System.Xml.XmlNode)

        ' A node with any other name is ignored. Rules already in the list are kept, so reading
        ' appends to them rather than replacing them.
        If Not node.Name.Equals("rules") Then Exit Sub

        Dim childNode As System.Xml.XmlNode
        For Each childNode In node.ChildNodes

            ' Rules are added in document order, which is the order WriteXml writes them.
            Me.Add(CommentRule.Parse(childNode))

        Next

    End Sub

    ''' <summary>
    ''' Adds the comment rule to collection.
    ''' </summary>
    ''' <param name="rule">Object to add.</param>

    Public Sub Add(ByVal rule As CommentRule)

        _rules.Add(rule)

    End Sub

    ''' <summary>
    ''' Gets the number of comment rules contained in the collection.
    ''' </summary>

    Public ReadOnly Property Count() As Integer
        Get
            Return _rules.Count
        End Get
    End Property

    ''' <summary>
    ''' Gets an Enumerator for collection.
    ''' </summary>
    ''' <returns>Collection Enumerator.</returns>

    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Delegates to the generic enumerator so both walk the same list.
        Return GetEnumerator()
    End Function

    ''' <summary>
    ''' Gets an Enumerator for collection.
    ''' </summary>
    ''' <returns>Collection Enumerator.</returns>

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of CommentRule) Implements System.Collections.Generic.IEnumerable(Of CommentRule).GetEnumerator
        Return _rules.GetEnumerator()
    End Function

    ''' <summary>
    ''' Gets the comment rule at the specified index.
    ''' </summary>

    Default Public ReadOnly Property Item(ByVal index As Integer) As CommentRule
        Get
            ' Index is 1-based: Item(1) is the first rule, and Item(0) or Item(Count + 1) throws
            ' from the underlying list.
            Return CType(_rules(index - 1), CommentRule)
        End Get
    End Property

    ''' <summary>
    ''' Removes the comment rule at the specified index.
    ''' </summary>

    Public Sub RemoveAt(ByVal index As Integer)
        ' RemoveAt uses the same 1-based index as Item, so RemoveAt(1) removes the first rule.
        _rules.RemoveAt(index - 1)
    End Sub

    ''' <summary>
    ''' Overridden. Returns the String that represents the current comment rules.
    ''' </summary>
    ''' <returns>The String that represents the current comment rules.</returns>

    Overrides Function ToString() As String
        Return _rules.ToString
    End Function

#End Region

#Region " Private vars "

    Private _rules As New System.Collections.Generic.List(Of CommentRule)

#End Region

End Class
