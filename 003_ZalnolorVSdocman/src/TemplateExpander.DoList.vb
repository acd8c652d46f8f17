Imports System.Text

Partial Friend Class TemplateExpander

    ''' <summary>
    ''' Expands a "$DOLIST$ $LIST-MACRO$" block up to its "$END-DOLIST$" once for each item of the
    ''' list, with the LIST-ITEM macros set to that item. Works like ExpandIfNotEmpty: position is
    ''' the start of the $DOLIST$ tag, and endPosition returns the last character of the block.
    ''' </summary>
    Private Function ExpandDoList(ByVal text As String, ByVal position As Int32, ByRef endPosition As Int32) As String

        endPosition = position
        Dim macroStart As Int32 = position
        position = text.IndexOf(ControlChars.Cr, macroStart)

        If position < 0 Then
            endPosition = text.Length
            HelpSettings.Logger.WriteWarning("Template file. Wrong syntax of DOLIST macro. Unfinished line.")
            Return String.Empty
        End If

        ' Argument macro of DOLIST on the same line; "$DOLIST$" is 8 characters.
        Dim argument As String = FindNextMacro(text, macroStart + 8, position - 1)
        If argument.Length = 0 OrElse argument.Equals("DOLIST") OrElse argument.Equals("IFNOTEMPTY") Then
            HelpSettings.Logger.WriteWarning("Template file. Wrong argument """ + argument + """ of DOLIST macro.")
            endPosition = position
            Return String.Empty
        End If

        position += 1
        Dim blockStart As Int32 = position
        Dim endStart As Int32 = -1
        ' Nested DOLIST blocks are passed over; only the depth-0 END-DOLIST ends the block.
        Dim depth As Int32 = 0
        While position < text.Length
            endPosition = text.Length - 1
            Dim macroName As String = FindNextMacro(text, position, endPosition)
            If macroName.Length = 0 Then
                position = text.Length
            Else
                If macroName.Equals("DOLIST") Then
                    depth += 1
                ElseIf macroName.Equals("END-DOLIST") Then
                    If depth = 0 Then
                        endStart = position
                        Exit While
                    End If
                    depth -= 1
                End If
                position = endPosition + 1
            End If
        End While

        If endStart = -1 Then
            HelpSettings.Logger.WriteWarning("Template file. Wrong syntax of DOLIST macro. $END-DOLIST tag missing.")
            endPosition = macroStart + 8 - 1
            Return String.Empty
        End If

        ' "$END-DOLIST$" is 12 characters.
        endPosition = endStart + 12 - 1
        Dim block As String = text.Substring(blockStart, endStart - blockStart)
        Dim list As EntryCollection = GetListValue(argument)
        Dim formatter As New LinkTextFormatter(Me)
        Dim builder As New StringBuilder()
        For i As Integer = 1 To list.Count
            SetListItemValues(list(i), i, list.Count, formatter)
            builder.Append(ExpandMacros(block, False))
        Next
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Sets the LIST-ITEM macros for one item of a DOLIST list.
    ''' </summary>
    Private Sub SetListItemValues(ByVal reference As DocReference, ByVal index As Integer, ByVal count As Integer, ByVal formatter As LinkTextFormatter)
        SetValue("LIST-ITEM-NUMBER", index.ToString())
        SetValue("LIST-ITEM-FIRST", If(index = 1, "y", ""))
        SetValue("LIST-ITEM-LAST", If(index = count, "y", ""))
        SetValue("LIST-ITEM", formatter.ConvertItem(reference))
        SetValue("LIST-ITEM-LABEL", reference.Label)
        SetValue("LIST-ITEM-PARAM", reference.ParameterName)
        SetValue("LIST-ITEM-TYPE", reference.Qualifier)
        SetValue("LIST-ITEM-COMMENT", reference.Qualifier)
        SetValue("LIST-ITEM-CONSTANT", reference.ConstantName)
        SetValue("LIST-ITEM-VALUE", reference.ConstantValue)
        SetValue("LIST-ITEM-SUMMARY", reference.Description)
        SetValue("LIST-ITEM-FULLNAME", reference.QualifiedName)
        SetValue("LIST-ITEM-CREF", reference.CrefName)
        SetValue("LIST-ITEM-FILE", reference.EncodedLink)
        SetValue("LIST-ITEM-IS-OPERATOR", If(reference.IsTypeItem, "y", ""))
    End Sub

End Class
