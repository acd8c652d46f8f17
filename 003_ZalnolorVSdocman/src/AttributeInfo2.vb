''' <summary>
''' Parses the leading attribute blocks of a Visual Basic declaration string, such as &lt;A,
''' B(1)&gt; &lt;C&gt; Sub X, into AttributeInfo entries, and splits those blocks from the rest of
''' the text. ParseAttributes peels off one angle-bracket block at a time and hands each one to
''' ParseAttributeList. ParseAttributeList splits a block at its top-level commas and builds each
''' entry through CreateAttribute. The public methods catch exceptions and return a partial list,
''' the original text or an empty string.
''' </summary>
Friend Class AttributeInfo2
	Inherits AttributeInfo

	Public Shared Function ParseAttributes(ByVal declaration As String) As List(Of AttributeInfo)

		Dim list As New List(Of AttributeInfo)

		Try

			declaration = declaration.TrimStart()

			If (declaration.StartsWith("<")) Then

				' gtPosition is one less than the position that the quote-aware search returns, so
				' the first gtPosition + 1 characters form the block up to its '>'. A search
				' result of zero or less leaves the list empty.
				Dim gtPosition As Integer = (StringHelper.IndexOfOutsideQuotes(declaration, ">", 1) - 1)
				If (gtPosition >= 0) Then

					Dim attribList As String = declaration.Substring(0, gtPosition + 1)

					declaration = declaration.Substring(gtPosition + 1)
					list = ParseAttributes(declaration)

					' The handled attributes have to be inserted as first into list
					list.InsertRange(0, ParseAttributeList(attribList))

				End If

			End If

		Catch
		End Try

		Return list

	End Function


	Public Shared Function SkipLeadingAttributes(ByVal declaration As String) As String

		' Leading blanks stay in the result: "<A> Sub X" gives " Sub X", and input that does not
		' begin with '<' comes back unchanged.
		Dim stringResult As String = declaration

		Try

			declaration = declaration.TrimStart()
			If (declaration.StartsWith("<")) Then

				Dim gtPosition As Integer = (StringHelper.IndexOfOutsideQuotes(declaration, ">", 1) - 1)
				If (gtPosition >= 0) Then

					declaration = declaration.Substring(gtPosition + 1)

					Return SkipLeadingAttributes(declaration)

				End If

			End If

		Catch
		End Try

		Return stringResult

	End Function

	Public Shared Function GetLeadingAttributes(ByVal declaration As String) As String

		Try

			' The prefix length is the total length minus the remainder's length: "<A> Sub X" has
			' 9 characters and its remainder " Sub X" has 6, which gives "<A>".
			Return declaration.Substring(0, (declaration.Length - SkipLeadingAttributes(declaration).Length))

		Catch
		End Try

		Return String.Empty

	End Function


	Private Shared Function ParseAttributeList(ByVal attributeText As String) As List(Of AttributeInfo)

		Dim closeBracketPosition As Integer
		Dim listResult As New List(Of AttributeInfo)

		Try

			attributeText = attributeText.Trim()
			If (attributeText.StartsWith("<") AndAlso attributeText.EndsWith(">")) Then

				attributeText = attributeText.Substring(1, attributeText.Length - 2).Trim()

				If (attributeText.Length = 0) Then
					Exit Try
				End If

				Dim attributeName, attributeArgs As String

				Dim openBracketPosition As Integer = attributeText.IndexOf("("c)
				Dim commaPosition As Integer = attributeText.IndexOf(","c)
				' Only a comma that comes before any '(' splits here, so the commas inside A(1, 2)
				' fall through to the last branch.
				If (commaPosition >= 0 AndAlso (openBracketPosition < 0 OrElse commaPosition < openBracketPosition)) Then

					' The first attribute has no argument list, so the list goes on at its comma.
					attributeName = attributeText.Substring(0, commaPosition)
					attributeArgs = ""
					closeBracketPosition = commaPosition - 1

				ElseIf (openBracketPosition < 0) Then

					attributeName = attributeText
					attributeArgs = ""
					closeBracketPosition = attributeText.Length - 1

				Else

					attributeName = attributeText.Substring(0, openBracketPosition)

					closeBracketPosition = StringHelper.FindTopLevelChar(attributeText, openBracketPosition + 1, "("c, ")"c)
					If (closeBracketPosition < 0) Then
						closeBracketPosition = attributeText.Length - 1
					End If

					attributeArgs = attributeText.Substring(openBracketPosition + 1, closeBracketPosition - (openBracketPosition + 1))

				End If

				Dim attrib As AttributeInfo = CreateAttribute(attributeName, attributeArgs)

				' Text after the end of the current attribute is parsed only when it begins with a
				' comma. It is wrapped in brackets again for the recursive call, so "A, B(1)"
				' gives A and then B with Value "1". Any other trailing text is dropped.
				If (closeBracketPosition < attributeText.Length - 1) Then

					attributeText = attributeText.Substring(closeBracketPosition + 1).TrimStart()
					If (attributeText.StartsWith(",")) Then

						attributeText = attributeText.Substring(1)
						attributeText = "<" & attributeText & ">"

						listResult = ParseAttributeList(attributeText)

					End If

				End If

				listResult.Insert(0, attrib)

			End If

		Catch
		End Try

		Return listResult

	End Function

	Private Shared Function CreateAttribute(ByVal attributeName As String, ByVal attributeArgs As String) As AttributeInfo

		Dim attrib As New AttributeInfo2
		Dim target As String = ""

		' Splits at the first colon: "Assembly: X" gives Target "Assembly" and Name "X". Only the
		' part after the colon is trimmed.
		Dim index As Integer = attributeName.IndexOf(":"c)
		If (index >= 0) Then
			target = attributeName.Substring(0, index)
			attributeName = attributeName.Substring(index + 1).Trim()
		End If

		attrib.Name = attributeName
		attrib.FullName = attributeName
		attrib.Value = attributeArgs
		attrib.Target = target

		Return attrib

	End Function

End Class
