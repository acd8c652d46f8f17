Imports System.Xml

''' <summary>
''' Condition that matches an input text against a regular expression.
''' </summary>
Friend Class CommentCondition

#Region " Public properties "

    ''' <summary>
    ''' Gets or sets the input text.
    ''' </summary>
    Public Property Input() As String
        Get
            Return _input
        End Get
        Set(value As String)
            _input = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the regular expression.
    ''' </summary>
    Public Property Pattern() As String
        Get
            Return _pattern
        End Get
        Set(value As String)
            _pattern = value
            ' create regexp pattern
            value = "\A(?:" & value & ")\Z"
            ' \A and \Z make the whole input match. \Z also allows one trailing newline, so
            ' "Foo" matches "Foo" and "Foo" plus a newline, but not "FooBar". Multiline
            ' affects only ^ and $. _pattern is stored before the Regex is built, so an
            ' invalid pattern throws ArgumentException while Pattern already returns the new
            ' text and _regex keeps the old one. Nothing is concatenated as "", giving "\A(?:)\Z".
            _regex = New System.Text.RegularExpressions.Regex(value, System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.Compiled)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the name of the input element.
    ''' </summary>
    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(value As String)
            _displayName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the value indicating, if this option is used.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
        End Set
    End Property

#End Region

#Region " Private fields "

    ''' <summary>
    ''' Regular expression object used to evaluate
    ''' filter condition.
    ''' </summary>
    Dim _regex As System.Text.RegularExpressions.Regex
    Dim _input As String
    Dim _pattern As String
    Dim _displayName As String
    Dim _enabled As Boolean

#End Region

#Region " Construction "

    Public Sub New(input As String, pattern As String)
        _displayName = String.Empty
        ' Input is set before Pattern, and setting Pattern builds the regex.
        Me.Input = input
        Me.Pattern = pattern
    End Sub

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Evaluates filter condition.
    ''' </summary>
    ''' <returns>Return True if the condition is not active or passes.</returns>
    Public Function Applies() As Boolean
        If (Not Enabled) Then Return True
        ' The shortcut checks run before the regex. ".*" therefore also accepts multi-line
        ' input, which "\A.*\Z" would reject. With an active pattern and Input Nothing,
        ' IsMatch throws ArgumentNullException.
        Return ((Pattern Is Nothing) OrElse (Pattern.Length = 0) OrElse Pattern.Equals(".*") OrElse _regex.IsMatch(Input))
    End Function

#End Region

#Region " Friend methods "

    ''' <summary>
    ''' Copies values of this options object to other.
    ''' </summary>
    ''' <param name="destination">An object to copy to.</param>
    Friend Sub CopyTo(destination As CommentCondition)
        destination.Enabled = Enabled
        destination.Input = Input
        destination.DisplayName = DisplayName
        ' Pattern is set last, which rebuilds the destination's regex from this pattern.
        destination.Pattern = Pattern
    End Sub

    ''' <summary>
    ''' Clones this object.
    ''' </summary>
    ''' <returns>New object of same type and same values.</returns>
    Friend Function Clone() As CommentCondition
        ' The regex is built twice here: once in the constructor and again by CopyTo.
        Dim newObj As New CommentCondition(Input, Pattern)
        CopyTo(newObj)
        Return newObj
    End Function

    ''' <summary>
    ''' Writes this options object to XmlWriter.
    ''' </summary>
    ''' <param name="writer">Writer to write to.</param>
    Public Sub WriteXml(writer As Xml.XmlTextWriter)
        writer.WriteStartElement("comment_condition")
        ' ReadXml treats any value other than exactly "yes" as disabled.
        If Enabled Then
            writer.WriteAttributeString("enabled", "yes")
        Else
            writer.WriteAttributeString("enabled", "no")
        End If
        writer.WriteStartElement("input_display_name")
        writer.WriteString(DisplayName)
        writer.WriteEndElement()
        writer.WriteStartElement("pattern")
        writer.WriteString(Pattern)
        writer.WriteEndElement()
        writer.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads this options object from XmlNode.
    ''' </summary>
    ''' <param name="node">Xml node containing serialized options.</param>
    Public Sub ReadXml(node As System.Xml.XmlNode)
        ' Any other element name leaves this object unchanged. Input is neither written nor
        ' read, so it keeps its previous value. The enabled attribute and both child elements
        ' must exist, or a NullReferenceException is thrown.
        If (node.Name.Equals("comment_condition")) Then
            Dim node_enabled As XmlNode = node.Attributes.GetNamedItem("enabled")
            If (Not node_enabled.Value.Equals("yes")) Then
                Enabled = False
            Else
                Enabled = True
            End If
            DisplayName = node("input_display_name").InnerText
            Pattern = node("pattern").InnerText
        End If
    End Sub

#End Region

End Class
