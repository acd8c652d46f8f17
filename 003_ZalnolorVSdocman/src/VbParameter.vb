''' <summary>
''' Parses the Of list of a generic Visual Basic declaration into type parameters, each with a name
''' and its constraint entries. ParseTypeParameters skips leading attribute blocks, cuts out the
''' first parenthesized list and, when that list begins with "Of ", splits it into parameters.
''' ParseDeclaration fills in one instance's name and raw constraint text, and ParseConstraints
''' turns that text into ParamInfo entries. The private constructor means that instances come only
''' from ParseTypeParameters.
''' </summary>
Friend Class VbParameter
	Inherits ParamInfo
	Implements ITypeParameter

	''' <summary>
	''' Holds the text after " As ", with the quotes around a braced list removed.
	''' </summary>
	Private _constraintText As String
	Private _constraints As MemberEntryCollection


	' ***************************************************************************
	' Function	: VbParameter.Name
	' ***************************************************************************
	Protected Friend Overrides ReadOnly Property Name() As String Implements ITypeParameter.Name
		Get
			Return _name
		End Get
	End Property

	Friend ReadOnly Property ConstraintText() As String
		Get
			Return _constraintText
		End Get
	End Property

	' ***************************************************************************
	' Function	: VbParameter.Constraints
	' ***************************************************************************
	Friend ReadOnly Property Constraints() As MemberEntryCollection Implements ITypeParameter.Constraints
		Get
			Return _constraints
		End Get
	End Property

	Private Sub New()
	End Sub

	' ***************************************************************************
	' Function	: VbParameter.ParseTypeParameters
	' ***************************************************************************
	Friend Shared Function ParseTypeParameters(ByVal declaration As String, ByVal member As CodeMember2) As TypeParamCollection
		Dim typeParams As TypeParamCollection
		' An exception stops parsing, and the parameters collected so far are returned.
		Try
			typeParams = New TypeParamCollection()
			' Each pass drops one "<...>" block, so "<A> Class C(Of T)" becomes "Class C(Of T)".
			' Nothing is trimmed before the first test, so the text must begin with '<' exactly.
			While "<" = Left(declaration, 1)
				declaration = declaration.Substring(1)
				Dim closePos As Integer = StringHelper.IndexOfOutsideQuotes(declaration, ">", 1)
				If closePos <= 0 Then
					Exit While
				End If
				declaration = StringHelper.TrimLeadingBlanks(Mid(declaration, closePos + 1))
			End While
			' startPos is the 1-based position just after the first '('. When there is no '(',
			' InStr gives 0, so startPos is 1 and the text is taken from its start.
			Dim startPos As Integer = InStr(1, declaration, "(", CompareMethod.Binary) + 1
			Dim endPos As Integer = ParamInfo.GetParamListEnd(declaration) - 1
			Dim text As String = Left(declaration, endPos)
			text = Mid(text, startPos)
			text = StringHelper.TrimLeadingBlanks(text)
			If text.StartsWith("Of ") Then
				text = text.Substring(3)
				' Braces become double quotes, so a list such as {Class, New} reaches
				' ParseDeclaration as a quoted span, which it then unwraps.
				text = text.Replace("{", """")
				text = text.Replace("}", """")
				While text <> ""
					endPos = ParamInfo.FindParamEnd(text, 1)
					Dim typeParam As VbParameter = New VbParameter
					typeParam.ParseDeclaration(Left(text, endPos), member)
					' Skips the parameter and the single separator character that follows it.
					text = Mid(text, endPos + 2)
					typeParams.Add(typeParam)
				End While
			End If
		Catch
		End Try
		Return typeParams
	End Function

	' ***************************************************************************
	' Function	: VbParameter.ParseDeclaration
	' ***************************************************************************
	Private Sub ParseDeclaration(ByVal declaration As String, ByVal member As CodeMember2)
		' For 'T As "Class, New"', " As " is found at 2, so the constraint starts at 6 and reads
		' Class, New once the quotes are removed. The name is the text before the first space,
		' which is T.
		Dim pos As Integer = StringHelper.IndexOfOutsideQuotes(declaration, " As ", 1)
		If Not pos = 0 Then
			pos += 4
			_constraintText = Mid(declaration, pos)
			_constraintText = Trim(_constraintText)
			If _constraintText.StartsWith(Chr(34)) Then
				_constraintText = _constraintText.Substring(1, _constraintText.Length - 2)
			End If
		Else
			_constraintText = ""
		End If
		_constraints = Me.ParseConstraints(Me.ConstraintText, member)
		pos = 1
		declaration = Mid(declaration, 1)
		declaration = LTrim(declaration)
		pos = 1
		Dim spacePos As Integer = StringHelper.IndexOfOutsideQuotes(declaration, " ", 1)
		' When there is no space, the whole text is the name, so a bare T gives the name T and no
		' constraints.
		If spacePos = 0 Then
			_name = Mid(declaration, pos)
		Else
			_name = Left(declaration, spacePos - 1)
			_name = Mid(_name, pos)
		End If
	End Sub

	' ***************************************************************************
	' Function	: VbParameter.ParseConstraints
	' ***************************************************************************
	Private Function ParseConstraints(ByVal constraintText As String, ByVal member As CodeMember2) As MemberEntryCollection
		Dim entries As New MemberEntryCollection

		' Constraint text that is blank gives an empty collection.
		If constraintText.Trim.Length > 0 Then
			Dim pos As Integer = 0
			While pos < constraintText.Length

				' argEnd is the index of the constraint's last character, and the Substring
				' includes that character.
				Dim argEnd As Integer = TypeReference.FindTypeArgumentEnd(constraintText, pos)
				Dim text As String = constraintText.Substring(pos, argEnd - pos + 1)
				text = text.Trim
				If text.Length <> 0 Then
					Dim entryText As String
					' The three keyword constraints stay bare, and the match is case-sensitive.
					' Any other constraint becomes a parameter declaration with the name x, so
					' IComparable is stored as "x As IComparable".
					If text.Equals("Class") Or text.Equals("Structure") Or text.Equals("New") Then
						entryText = text
					Else
						entryText = "x As " & text
					End If
					Dim entry As New ParamInfo(entryText, member)
					entries.Add(entry)
					pos = argEnd + 1
					' Steps over one comma after a constraint. An empty piece moves on by a single
					' character instead.
					If (pos < constraintText.Length AndAlso constraintText.Chars(pos) = ","c) Then
						pos += 1
					End If
				Else

					pos += 1

				End If
			End While
		End If
		Return entries
	End Function
End Class
