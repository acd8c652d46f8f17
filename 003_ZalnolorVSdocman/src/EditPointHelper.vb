''' <summary>
''' Shared helpers over EnvDTE edit points that find where a declaration starts, including its
''' attributes, and collect its text up to the first ';', '{' or '}'.
''' </summary>
Friend Class EditPointHelper

	' ***************************************************************************
	' Function	: EditPointHelper.GetStartLine
	' 
	' Purpose	: Get the line where the element declaration starts. Considers specified
	'			  CodeElement to skip backward over its Attributes.
	' ***************************************************************************
	Friend Shared Function GetStartLine(ByVal editPoint As EnvDTE.EditPoint, _
		ByVal offset As Integer, ByVal member As CodeMember2) As Integer

		' The line is that of the earliest attribute when the member has attributes; otherwise
		' it is the line where the element itself starts.
		Return GetElementStartPoint(editPoint, member).Line
	End Function


	' ***************************************************************************
	' Function	: EditPointHelper.CreateCommentBlock
	' 
	' Purpose	: Return the source text from the beginning of characters that belong
	'			  to a code element declaration to the first block separator (';', '{' or '}')
	'			  excluding block content (in case of code block element). Also extracts all
	'			  comments lying before the separator.
	'			  Considers specified CodeElement to skip backward over its Attributes.
	' ***************************************************************************
	Friend Shared Function CreateCommentBlock(ByVal editPoint As EnvDTE.EditPoint, ByVal member As CodeMember2) As SourceRange
		Dim range As New SourceRange
		' Starting at the earliest attribute means the attribute text is part of the range.
		range.StartPoint = GetElementStartPoint(editPoint, member)

		' Fills range.Text and range.EndPoint in place; the returned point is not needed here.
		ReadCommentText(range)

		Return range
	End Function

	' ***************************************************************************
	' Function	: EditPointHelper.GetElementStartPoint
	' ***************************************************************************
	Friend Shared Function GetElementStartPoint(ByVal editPoint As EnvDTE.EditPoint, ByVal member As CodeMember2) As EnvDTE.EditPoint

		' ***************************************************************************
		' Get the element's attributes edit point
		' ***************************************************************************
		If member.Attributes IsNot Nothing Then
			' An empty attribute list falls through to the element's own start point.
			If member.Attributes.Count > 0 Then

				' Create new copy of editPoint
				Dim editPointResult As EnvDTE.EditPoint = editPoint.CreateEditPoint
				' Work on a copy so the caller's editPoint does not move.
				editPointResult.MoveToAbsoluteOffset(editPoint.AbsoluteCharOffset)

				' Go to the begin of the attributes
				For Each attrib As AttributeInfo In member.Attributes
					' Only attributes that start earlier move the point, so the result is the
					' earliest of editPoint and all attribute starts, in any list order.
					If attrib.StartPoint.LessThan(editPointResult) Then
						editPointResult.MoveToAbsoluteOffset(attrib.StartPoint.AbsoluteCharOffset)
					End If
				Next

				Return editPointResult

			End If

			' Create new copy of editPoint
			Dim root As EnvDTE.EditPoint = member.MemberElement.StartPoint.CreateEditPoint()
			root.MoveToAbsoluteOffset(member.MemberElement.StartPoint.AbsoluteCharOffset)

			Return root
		Else

			' Create new copy of editPoint
			Dim root As EnvDTE.EditPoint = member.MemberElement.StartPoint.CreateEditPoint()
			root.MoveToAbsoluteOffset(member.MemberElement.StartPoint.AbsoluteCharOffset)

			Return root
		End If

	End Function

	' ***************************************************************************
	' Function	: EditPointHelper.ReadCommentText
	' ***************************************************************************
	Friend Shared Function ReadCommentText(ByVal range As SourceRange) As EnvDTE.EditPoint

		' Scans line by line from the start point. Text before a comment marker is appended,
		' comment bodies are skipped, and the first ';', '{' or '}' ends the scan.
		Dim matchPattern As String = Nothing
		Dim startPoint As EnvDTE.EditPoint = range.StartPoint

		Dim point As EnvDTE.EditPoint = startPoint.CreateEditPoint()
		point.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)

		Dim startPattern As String

		While (Not point.AtEndOfDocument)

			Dim currentLine As String = GetLineText(point)

			Dim patterns() As String = {";", "{", "}", "//", "/*"}
			Dim index As Integer = StringHelper.IndexOfAnyOutsideQuotes(currentLine, patterns, matchPattern, point.LineCharOffset)

			' Zero means nothing matched on this line. The match is used as a column, compared
			' with LineCharOffset.
			If (index > 0) Then
				' The starting pattern is found on the current line

				startPattern = matchPattern
				Select Case startPattern

					Case ";", "{", "}"
						' The separator itself is not appended. EndPoint is left one character
						' before it.
						range.Text &= point.GetText(index - point.LineCharOffset)
						point.MoveToLineAndOffset(point.Line, index)
						point.CharLeft(1)
						range.EndPoint = point
						Return point

					Case "/*"
						' Get the block comment including start point
						range.Text &= point.GetText(index - point.LineCharOffset)
						point.MoveToLineAndOffset(point.Line, index)
						point = FindCommentEnd(point)
						point.CharRight(1)

					Case "//"
						' A line comment hides the rest of its line, so the scan jumps to the
						' start of the next line.
						range.Text &= point.GetText(index - point.LineCharOffset) & vbCr
						point.EndOfLine()
						point.CharRight(1)

				End Select
			Else
				' The pattern is not found on the current line

				range.Text &= point.GetText(point.LineLength - point.LineCharOffset + 1) & vbCr
				point.EndOfLine()
				point.CharRight(1)

			End If

		End While

		' Reached only when no separator is found before the end of the document. EndPoint is
		' then the document end.
		range.EndPoint = point
		Return point

	End Function

	' ***************************************************************************
	' Function	: EditPointHelper.FindCommentEnd
	' ***************************************************************************
	Friend Shared Function FindCommentEnd(ByVal editPoint As EnvDTE.EditPoint) As EnvDTE.EditPoint

		' The copy keeps the caller's point fixed. FindPattern writes the end of the match
		' into endPoint.
		Dim searchPoint As EnvDTE.EditPoint = editPoint.CreateEditPoint()

		Dim endPoint As EnvDTE.EditPoint = editPoint.CreateEditPoint()
		searchPoint.MoveToAbsoluteOffset(editPoint.AbsoluteCharOffset)
		If searchPoint.FindPattern("*" & "/", EnvDTE.vsFindOptions.vsFindOptionsMatchInHiddenText, endPoint) Then
			' go back one char left
			endPoint.CharLeft(1)
		Else
			' With no closing marker the comment runs to the end of the document.
			endPoint.EndOfDocument()
		End If

		Return endPoint

	End Function

	' ***************************************************************************
	' Function	: EditPointHelper.FindCommentStart
	' 
	' Purpose	: Find the beginning of the block comment before the edit point
	' ***************************************************************************
	Friend Shared Function FindCommentStart(ByVal editPoint As EnvDTE.EditPoint) As EnvDTE.EditPoint
		Dim searchPoint As EnvDTE.EditPoint = editPoint.CreateEditPoint()
		searchPoint.MoveToAbsoluteOffset(editPoint.AbsoluteCharOffset)
		' Searches backward from the point. On success searchPoint is moved to the match;
		' otherwise it is moved to the document start.
		If Not searchPoint.FindPattern("/" & "*", EnvDTE.vsFindOptions.vsFindOptionsMatchInHiddenText Or EnvDTE.vsFindOptions.vsFindOptionsBackwards) Then
			searchPoint.StartOfDocument()
		End If
		Return searchPoint
	End Function


	' ***************************************************************************
	' Function	: EditPointHelper.GetTextToLineEnd
	' 
	' Purpose	: Vrací kód od aktuální pozice do konce řádku. Nevrací konce řádků.
	' ***************************************************************************
	Private Shared Function GetTextToLineEnd(ByVal editPoint As EnvDTE.EditPoint) As String

		Dim text As String = String.Empty

		Try

			' The extra character is the line break. If it is vbCr it is dropped below. Any
			' failure returns an empty string.
			text = editPoint.GetText(editPoint.LineLength - editPoint.LineCharOffset + 1)
			If (text.EndsWith(vbCr)) Then
				text = Left(text, Len(text) - 1)
			End If

		Catch
			' nepodařilo se načíst kód
		End Try

		Return text

	End Function


	' ***************************************************************************
	' Function	: EditPointHelper.GetTextFromLineStart
	' 
	' Purpose	: Vrací kód od začátku řádku do aktuální pozice. Nevrací konce řádků.
	' ***************************************************************************
	Private Shared Function GetTextFromLineStart(ByVal editPoint As EnvDTE.EditPoint) As String

		Dim text As String = String.Empty

		Try

			' Columns start at 1, so reading LineCharOffset characters backward takes one more
			' than precede the point on its line. A leading vbCr is dropped.
			text = editPoint.GetText(-editPoint.LineCharOffset)
			If (text.StartsWith(vbCr)) Then
				text = Mid(text, 2)
			End If

		Catch
			' nepodařilo se načíst kód
		End Try

		Return text

	End Function


	' ***************************************************************************
	' Function	: EditPointHelper.GetLineText
	' 
	' Purpose	: Return the text of the edit point's line
	' ***************************************************************************
	Private Shared Function GetLineText(ByVal editPoint As EnvDTE.EditPoint) As String

		Dim lineText As String = Nothing

		Try

			' Set before the read so that a failed read returns an empty string rather than
			' Nothing.
			lineText = String.Empty
			Dim currentLineNumber As Integer = editPoint.Line
			' The end line is exclusive, so only line currentLineNumber is returned.
			lineText = editPoint.GetLines(currentLineNumber, currentLineNumber + 1)

			If (lineText.EndsWith(vbCr)) Then
				lineText = Left(lineText, Len(lineText) - 1)
			End If

		Catch
			' error
		End Try

		Return lineText

	End Function

End Class
