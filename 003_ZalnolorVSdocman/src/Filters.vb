Imports System.Xml
Imports System.Text.RegularExpressions


''' <summary>
''' Contains filters for different symbols.
''' </summary>
Friend Class FilterCollection

	Implements Generic.IEnumerable(Of RegexFilter)

	Private FFilters As Generic.List(Of RegexFilter)
	''' <summary>
	''' Contains all symbol filters.
	''' </summary>
	Sub New()
		FFilters = New Generic.List(Of RegexFilter)
	End Sub

	''' <summary>
	''' Copies the symbol filters to the <paramref name="aClasses">specified</paramref> 
	''' collection.
	''' </summary>
	Friend Sub CopyInto(ByVal aClasses As FilterCollection)
		' The target's existing filters are discarded. Each filter is cloned, so later edits
		' to one collection do not affect the other.
		aClasses.FFilters = New Generic.List(Of RegexFilter)
		For Each lFilter As RegexFilter In Me
			aClasses.Add(lFilter.Clone())
		Next
	End Sub

	''' <summary>
	''' Copies and returns the symbol filters.
	''' </summary>
	Friend Function Clone() As FilterCollection
		Clone = New FilterCollection()
		Me.CopyInto(Clone)
	End Function

	''' <summary>
	''' Adds a filter into the symbol filters.
	''' </summary>
	Public Sub Add(ByVal aFilter As RegexFilter)
		FFilters.Add(aFilter)
	End Sub

	''' <summary>
	''' Writes the filters to the Xml writer (Xml node 'filters').
	''' </summary>
	Public Sub WriteXml(ByVal xmlWriter As XmlTextWriter)
		xmlWriter.WriteStartElement("filters")
		For Each lFilter As RegexFilter In Me
			lFilter.WriteXml(xmlWriter)
		Next
		xmlWriter.WriteEndElement()
	End Sub

	''' <summary>
	''' Loads the symbol filters from the specified Xml node.
	''' </summary>
	Public Sub ReadXml(ByVal xmlNode As XmlNode)
		Dim xmlChildNode As XmlNode
		' A root with any other name is ignored silently, and nothing is added.
		If xmlNode.Name.Equals("filters") Then
			For Each xmlChildNode In xmlNode.ChildNodes
				Add(RegexFilter.FromXml(xmlChildNode))
			Next
		End If
	End Sub

	''' <summary>
	''' Loads the symbol filters from the specified string.
	''' </summary>
	Friend Sub LoadXml(ByVal aString As String)
		Dim xmlDoc As XmlDocument
		xmlDoc = New XmlDocument()
		xmlDoc.LoadXml(aString)
		' Filters are appended to any already present; the collection is not cleared first.
		ReadXml(xmlDoc.DocumentElement)
	End Sub

	''' <summary>
	''' Saves the inner state of symbol filters to the string.
	''' </summary>
	Friend Function ToXmlString() As String
		Dim lStringBuilder As Text.StringBuilder = New Text.StringBuilder()
		' The writer reports UTF-8, so the declaration from WriteStartDocument names utf-8
		' instead of the utf-16 a plain StringWriter reports.
		Dim lSW As IO.StringWriter = New EncodingStringWriter(lStringBuilder, System.Text.Encoding.UTF8)
		Dim lXmlWriter As XmlTextWriter = New XmlTextWriter(lSW)
		lXmlWriter.Formatting = System.Xml.Formatting.Indented
		lXmlWriter.WriteStartDocument()
		WriteXml(lXmlWriter)
		lXmlWriter.Flush()
		' Flush and Close must run before the builder is read, or buffered output may be
		' missing.
		lXmlWriter.Close()
		Return lStringBuilder.ToString()
	End Function

	''' <summary>
	''' Gets the number of filters.
	''' </summary>
	Public ReadOnly Property Count() As Integer
		Get
			Return FFilters.Count
		End Get
	End Property

	Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return FFilters.GetEnumerator()
	End Function

	Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of RegexFilter) Implements System.Collections.Generic.IEnumerable(Of RegexFilter).GetEnumerator
		Return FFilters.GetEnumerator()
	End Function

	Public Default ReadOnly Property Item(ByVal index As Integer) As RegexFilter
		Get
			' Indexes are 1-based: Item(1) is the first filter and Item(Count) the last.
			Return FFilters(index - 1)
		End Get
	End Property

	''' <summary>
	''' Removes a symbol filter from the specified index.
	''' </summary>
	Public Sub RemoveAt(ByVal index As Integer)
		' Uses the same 1-based index as Item.
		FFilters.RemoveAt(index - 1)
	End Sub

	''' <summary>
	''' Returns string representation of the object.
	''' </summary>
	Public Overrides Function ToString() As String
		Return FFilters.ToString()
	End Function

	''' <summary>
	''' String writer that reports the specified encoding.
	''' </summary>
	Private Class EncodingStringWriter
		Inherits IO.StringWriter

		Private FEncoding As Text.Encoding

		Public Sub New(ByVal sb As Text.StringBuilder, ByVal aEncoding As Text.Encoding)
			MyBase.New(sb)
			FEncoding = aEncoding
		End Sub

		Public Overrides ReadOnly Property Encoding() As Text.Encoding
			Get
				Return FEncoding
			End Get
		End Property
	End Class

End Class

''' <summary>
''' Represents a symbol filter.
''' </summary>
Friend Class RegexFilter

	Friend Enum InputKind
		Fullname = 0
		Signature = 1
		SignatureAndComment = 2
	End Enum

	Private FInputFilter As InputKind = InputKind.Fullname
	Friend Property InputFilter() As InputKind
		Get
			Return FInputFilter
		End Get
		Set(ByVal Value As InputKind)
			FInputFilter = Value
		End Set
	End Property

	''' <summary>
	''' Indicates how the filter will be displayed.
	''' </summary>
	Public ReadOnly Property DisplayName() As String
		Get
			' A blank or Nothing name falls back to the pattern, e.g. "Exclude - .*Test".
			If IsInclude = True Then
				Dim lName As String = "Include - "
				If FilterName Is Nothing OrElse FilterName.Trim().Length = 0 Then
					lName &= Condition.Pattern
				Else
					lName &= FilterName
				End If
				Return lName
			Else
				Dim lName As String = "Exclude - "
				If FilterName Is Nothing OrElse FilterName.Trim().Length = 0 Then
					lName &= Condition.Pattern
				Else
					lName &= FilterName
				End If
				Return lName
			End If
		End Get
	End Property

	Private FName As String = String.Empty
	Public Property FilterName() As String
		Get
			Return FName
		End Get
		Set(ByVal Value As String)
			FName = Value
		End Set
	End Property

	Private FCondition As RegexCondition
	Public Property Condition() As RegexCondition
		Get
			Return FCondition
		End Get
		Set(ByVal Value As RegexCondition)
			FCondition = Value
		End Set
	End Property

	Private FInclude As Boolean = True
	Friend Property IsInclude() As Boolean
		Get
			Return FInclude
		End Get
		Set(ByVal Value As Boolean)
			FInclude = Value
		End Set
	End Property

	Sub New()
		Me.FilterName = String.Empty
		' A new filter has an empty pattern, which matches every input.
		Me.Condition = New RegexCondition("", "")
	End Sub

	''' <summary>
	''' Returns true if a given text matches a condition.
	''' </summary>
	Public Function Matches(ByVal AText As String) As Boolean
		' The text is stored on the condition before matching and stays there after the call.
		Condition.Input = AText
		Return Condition.IsMatch()
	End Function

	''' <summary>
	''' Copies the current instance members to the destination object.
	''' </summary>
	Friend Sub CopyTo(ByVal aClassMask As RegexFilter)
		aClassMask.FilterName = Me.FilterName
		aClassMask.Condition = Me.Condition.Clone()
		aClassMask.IsInclude = Me.IsInclude
		aClassMask.InputFilter = Me.InputFilter
	End Sub

	''' <summary>
	''' Returns a copy of the object.
	''' </summary>
	Friend Overridable Function Clone() As RegexFilter
		Clone = New RegexFilter()
		Me.CopyTo(Clone)
	End Function

	''' <summary>
	''' Writes the object to the Xml writer.
	''' </summary>
	Public Sub WriteXml(ByVal xmlWriter As XmlTextWriter)
		' Element names and enum strings here must stay in step with ReadXml.
		xmlWriter.WriteStartElement("regex_filter")
		xmlWriter.WriteStartElement("include")
		If Me.IsInclude Then
			xmlWriter.WriteString("yes")
		Else
			xmlWriter.WriteString("no")
		End If
		xmlWriter.WriteEndElement()

		xmlWriter.WriteStartElement("applicable_input")
		Select Case Me.InputFilter
			Case InputKind.Fullname
				xmlWriter.WriteString("fullname")
			Case InputKind.Signature
				xmlWriter.WriteString("signature")
			Case InputKind.SignatureAndComment
				xmlWriter.WriteString("signatureAndComment")
		End Select
		xmlWriter.WriteEndElement()

		xmlWriter.WriteStartElement("name")
		xmlWriter.WriteString(Me.FilterName)
		xmlWriter.WriteEndElement()
		xmlWriter.WriteStartElement("condition")
		Me.Condition.WriteXml(xmlWriter)
		xmlWriter.WriteEndElement()
		xmlWriter.WriteEndElement()
	End Sub

	''' <summary>
	''' Loads the object from the Xml node.
	''' </summary>
	Public Sub ReadXml(ByVal anXmlNode As XmlNode)
		' The include, applicable_input, name and condition elements must all exist. A missing
		' one makes the indexer return Nothing, and the member access after it throws. Their
		' order in the file does not matter.
		If anXmlNode.Name.Equals("regex_filter") Then
			' Any value other than exactly "yes" makes this an exclude filter.
			If Not anXmlNode("include").InnerText.Equals("yes") Then
				Me.IsInclude = False
			Else
				Me.IsInclude = True
			End If
			Dim lInputFilter As String = anXmlNode("applicable_input").InnerText
			' An unrecognised value leaves InputFilter unchanged, which is Fullname for a
			' freshly created filter.
			Select Case lInputFilter
				Case "fullname"
					Me.InputFilter = InputKind.Fullname
				Case "signature"
					Me.InputFilter = InputKind.Signature
				Case "signatureAndComment"
					Me.InputFilter = InputKind.SignatureAndComment
			End Select
			Me.FilterName = anXmlNode("name").InnerText
			Me.Condition.ReadXml(anXmlNode("condition")("regex_filter_condition"))
		End If
	End Sub

	''' <summary>
	''' Returns a new object instance loaded from the Xml node.
	''' </summary>
	Public Shared Function FromXml(ByVal anXmlNode As XmlNode) As RegexFilter
		If anXmlNode.Name.Equals("regex_filter") Then
			Dim lClassMask As New RegexFilter
			lClassMask.ReadXml(anXmlNode)
			Return lClassMask
		End If
		Return Nothing
	End Function

End Class

''' <summary>
''' Represents a condition (string + pattern)
''' </summary>
Friend Class RegexCondition

	Private FRegex As Regex

	Private FInput As String
	Public Property Input() As String
		Get
			Return FInput
		End Get
		Set(ByVal Value As String)
			FInput = Value
		End Set
	End Property

	Private FPattern As String
	Public Property Pattern() As String
		Get
			Return FPattern
		End Get
		Set(ByVal Value As String)
			FPattern = Value
			' The pattern is anchored so it must match the whole input, not a substring.
			' Example: "Foo.*" becomes "\A(?:Foo.*)\Z", which matches "FooBar" but not "MyFooBar".
			' \Z still allows one trailing newline, and Multiline only changes ^ and $ written
			' inside the pattern. A Nothing pattern concatenates as empty, giving "\A(?:)\Z".
			Value = "\A(?:" & Value & ")\Z"
			' A new compiled regex is built on every assignment, including every clone and
			' every load. An invalid pattern therefore throws here, not at match time.
			FRegex = New System.Text.RegularExpressions.Regex(Value, System.Text.RegularExpressions.RegexOptions.Multiline Or System.Text.RegularExpressions.RegexOptions.Compiled)
		End Set
	End Property

	Sub New(ByVal input As String, ByVal pattern As String)
		Me.Input = input
		Me.Pattern = pattern
	End Sub

	''' <summary>
	''' Returns whether the string matches the pattern.
	''' </summary>
	Public Function IsMatch() As Boolean
		' Empty, Nothing and ".*" accept every input without running the regex, so Input may
		' be Nothing in those cases. For ".*" this also accepts multi-line input, which the
		' anchored regex would reject.
		If Pattern Is Nothing OrElse Pattern.Length = 0 OrElse Pattern.Equals(".*") Then
			Return True
		Else
			Return FRegex.IsMatch(Input)
		End If
	End Function

	''' <summary>
	''' Copies the current instance members to the destination object.
	''' </summary>
	Friend Sub CopyTo(ByVal aRegexFilterCondition As RegexCondition)
		aRegexFilterCondition.Input = Me.Input
		aRegexFilterCondition.Pattern = Me.Pattern
	End Sub


	''' <summary>
	''' Returns a copy of the object.
	''' </summary>
	Friend Function Clone() As RegexCondition
		Clone = New RegexCondition(Me.Input, Me.Pattern)
		Me.CopyTo(Clone)
	End Function

	''' <summary>
	''' Writes the object to the Xml writer.
	''' </summary>
	Public Sub WriteXml(ByVal xmlWriter As XmlTextWriter)
		xmlWriter.WriteStartElement("regex_filter_condition")
		xmlWriter.WriteStartElement("pattern")
		xmlWriter.WriteString(Me.Pattern)
		xmlWriter.WriteEndElement()
		xmlWriter.WriteEndElement()
	End Sub

	''' <summary>
	''' Loads the object from the Xml node.
	''' </summary>
	Public Sub ReadXml(ByVal anXmlNode As XmlNode)
		If anXmlNode.Name.Equals("regex_filter_condition") Then
			Me.Pattern = anXmlNode("pattern").InnerText
		End If
	End Sub
End Class
