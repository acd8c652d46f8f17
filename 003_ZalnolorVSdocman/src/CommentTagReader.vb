' Parses an @-tag comment syntax, with lines such as "@param name text", "@see ref label" and
' "@set object constant value text", into the documentation entries that IProjectDocumentation
' asks for. Assigning CommentLines joins the raw lines with vbCr. Depending on IsEnabled, it then
' either folds code blocks or XML-escapes the text, and it re-splits the result into the stored
' list that every getter scans. A tag's text runs from its own line through the following lines
' until IsTagLine recognizes another tag, and FormatContinuationLine reshapes those continuation
' lines according to the project's indent mode. GetParams and GetTypeParams also merge the parsed
' descriptions with the parameters declared on Member, so Member must be assigned before those
' calls.
Imports System.Text

Partial Friend Class CommentTagReader
    Implements IProjectDocumentation
    ''' <summary>
    ''' Read here only for its indent mode, which selects how FormatContinuationLine reshapes
    ''' continuation lines.
    ''' </summary>
    Dim _projectProfile As Settings.ProjectProfile
    ''' <summary>
    ''' Supplies the user-defined tags. Their names extend the set of line starts that IsTagLine
    ''' treats as tags, and GetUserTags reports one entry per configured tag.
    ''' </summary>
    Dim _preferences As Settings.Preferences
    ''' <summary>
    ''' Handed to every DocReference this class creates.
    ''' </summary>
    Private ReadOnly _mobjRepository As CommentRepository
    Friend ReadOnly Property Repository() As CommentRepository
        Get
            Return _mobjRepository
        End Get
    End Property
    ''' <summary>
    ''' Backs IsEnabled. When True, the CommentLines setter escapes the text for XML and turns the
    ''' $CODE$ and $C$ markers into tags. When False, ProtectCodeBlocks folds each code block onto a
    ''' single line instead.
    ''' </summary>
    Dim _boolXmlEncoding As Boolean = False
    Public Property IsEnabled() As Boolean Implements IProjectDocumentation.IsEnabled
        Get
            Return _boolXmlEncoding
        End Get
        Set(ByVal Value As Boolean)
            _boolXmlEncoding = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the processed lines. Every getter indexes it from 1 to Count, or enumerates it, and
    ''' reads it directly, so it must be assigned before any getter is called.
    ''' </summary>
    Dim _commentLines As LineList
    Public Property CommentLines() As LineList Implements IProjectDocumentation.CommentLines
        Get
            Return _commentLines
        End Get
        Set(ByVal Value As LineList)

            ' If Value is Nothing, the Join call throws, and the Catch stores an empty list, so
            ' the getters see no lines at all.
            Try
                ' Joining, protecting, optional encoding and re-splitting all happen at
                ' assignment. IsEnabled must therefore be set before CommentLines, and changing it
                ' later does not re-encode the stored lines.
                Dim strComment As New StringBuilder(ProtectCodeBlocks(Value.Join(vbCr)))
                If IsEnabled Then

                    ' The ampersand must be escaped first. Otherwise the "&" of every entity added
                    ' by the following replacements would be escaped again, so "<" would end as
                    ' "&amp;lt;".
                    strComment.Replace("&", "&amp;")
                    strComment.Replace("<", "&lt;")
                    strComment.Replace(">", "&gt;")
                    strComment.Replace("""", "&quot;")
                    strComment.Replace("'", "&apos;")

                    ' The markers are replaced after escaping, so the inserted tags stay
                    ' unescaped: "a<b $C$x$END-C$" becomes "a&lt;b <c>x</c>". Replacing $CODE$
                    ' before $END-CODE$ leaves the end marker intact, because the CODE inside it
                    ' is preceded by "-" and not by "$".
                    strComment.Replace("$CODE$", "<code>")
                    strComment.Replace("$END-CODE$", "</code>")

                    strComment.Replace("$C$", "<c>")
                    strComment.Replace("$END-C$", "</c>")

                End If

                ' When ProtectCodeBlocks has run, a block's inner line breaks are already $EOL$. A
                ' whole block therefore lands inside one stored line, and its inner lines never
                ' begin a line that IsTagLine could inspect.
                _commentLines = SplitLines(strComment.ToString)
            Catch
                _commentLines = New LineList
            End Try

        End Set
    End Property
    ''' <summary>
    ''' Read by GetParams and GetTypeParams to get the declared parameter lists. When it is Nothing,
    ''' both of those methods return an empty collection.
    ''' </summary>
    Dim _member As CodeMember2
    Public Property Member() As CodeMember2 Implements IProjectDocumentation.Member
        Get
            Return _member
        End Get
        Set(ByVal Value As CodeMember2)
            _member = Value
        End Set
    End Property
    ''' <summary>
    ''' Stores the settings and the repository only. CommentLines and Member stay unset until the
    ''' caller assigns them.
    ''' </summary>
    Sub New(ByVal profileSettings As Settings.ProjectProfile, ByVal userPreferences As Settings.Preferences, _
            ByVal sourceRepository As CommentRepository)
        Me._projectProfile = profileSettings
        Me._preferences = userPreferences
        _mobjRepository = sourceRepository
    End Sub
    ''' <summary>
    ''' Splits on vbCr only, matching the join done in the CommentLines setter.
    ''' </summary>
    Private Function SplitLines(ByVal text As String) As LineList
        Dim result As New LineList
        ' Consecutive vbCr characters produce empty elements, so blank lines survive as empty list
        ' items.
        Dim arrComments() As String = Split(text, vbCr)
        For Each line As String In arrComments
            result.Add(line)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns the 1-based position of whichever comes first, a tab or a space, or 0 when neither
    ''' occurs. A missing one is set just past the other so that the comparison picks the one found.
    ''' For "name desc", tab is 0 and space is 5, so tab becomes 6 and the result is 5. Callers then
    ''' take Left(line, 4) as the name and Mid(line, 5), trimmed, as the rest.
    ''' </summary>
    Friend Function FindFirstSeparator(ByVal text As String) As Integer
        Dim intIdxTab As Integer = InStr(1, text, vbTab)
        Dim intIdxSpace As Integer = InStr(1, text, " ")

        If intIdxTab = 0 And intIdxSpace = 0 Then Return 0
        If intIdxTab = 0 Then intIdxTab = intIdxSpace + 1
        If intIdxSpace = 0 Then intIdxSpace = intIdxTab + 1

        If intIdxTab < intIdxSpace Then
            Return intIdxTab
        Else
            Return intIdxSpace
        End If
    End Function
    ''' <summary>
    ''' Applies the same rule as FindFirstSeparator, but starts the search at the 1-based
    ''' startIndex, which lets FindListItemEnd step past separators it rejects.
    ''' </summary>
    Friend Function FindSeparatorFrom(ByVal text As String, ByVal startIndex As Integer) As Integer
        Dim intIdxTab As Integer = InStr(startIndex, text, vbTab)
        Dim intIdxSpace As Integer = InStr(startIndex, text, " ")

        If intIdxTab = 0 And intIdxSpace = 0 Then Return 0
        If intIdxTab = 0 Then intIdxTab = intIdxSpace + 1
        If intIdxSpace = 0 Then intIdxSpace = intIdxTab + 1

        If intIdxTab < intIdxSpace Then
            Return intIdxTab
        Else
            Return intIdxSpace
        End If
    End Function
    ''' <summary>
    ''' Finds the separator that ends a reference which may contain a comma-and-space list, by
    ''' skipping any separator whose preceding character is a comma. For "Foo(a, b) text", the space
    ''' at 7 follows a comma and is skipped, while the space at 10 follows ")" and is returned, so
    ''' callers split off "Foo(a, b)". For "Foo(a, b)" alone, no acceptable separator remains, the
    ''' result is 0, and the whole line becomes the reference.
    ''' </summary>
    Friend Function FindListItemEnd(ByVal text As String) As Integer
        Dim intAfterRefIndex As Integer = 1
        Dim intRefIndex As Integer
        ' Text of length 0 or 1 never enters the loop and returns 0.
        Do While intAfterRefIndex < text.Length
            intRefIndex = FindSeparatorFrom(text, intAfterRefIndex)
            Try
                ' intRefIndex is 1-based, so the character before the separator sits at 0-based
                ' index intRefIndex - 2. When no separator is found, intRefIndex is 0, Substring
                ' throws, and the empty Catch falls through to Exit Do, which leaves 0 as the
                ' result.
                If text.Substring(intRefIndex - 2, 1).Equals(",") Then
                    intAfterRefIndex = intRefIndex + 1
                    Continue Do
                End If
            Catch
            End Try
            Exit Do
        Loop
        Return intRefIndex
    End Function
    ''' <summary>
    ''' Makes the same tab-or-space choice as FindFirstSeparator, but takes both positions from
    ''' StringHelper.IndexOfOutsideQuotes, searching from position 1. A 0 from that helper is
    ''' treated as not found.
    ''' </summary>
    Friend Function FindTokenEnd(ByVal text As String) As Integer
        Dim intIdxTab As Integer = StringHelper.IndexOfOutsideQuotes(text, vbTab, 1)
        Dim intIdxSpace As Integer = StringHelper.IndexOfOutsideQuotes(text, " ", 1)

        If intIdxTab = 0 And intIdxSpace = 0 Then Return 0
        If intIdxTab = 0 Then intIdxTab = intIdxSpace + 1
        If intIdxSpace = 0 Then intIdxSpace = intIdxTab + 1

        If intIdxTab < intIdxSpace Then
            Return intIdxTab
        Else
            Return intIdxSpace
        End If
    End Function
    Private Function IsTagLine(ByVal text As String) As Boolean
        Dim boolSeeOrError As Boolean = False
        text = Trim(text)
        text = StringHelper.TrimLeadingBlanks(text)

        If (text.StartsWith("@see")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@param")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@typeparam")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@rem")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@same")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@return")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@example")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@set")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@author")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@revision")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@version")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@includesource")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@compilewhen")) Then
            boolSeeOrError = True
        ElseIf (text.StartsWith("@exception")) Then
            boolSeeOrError = True

        Else
            ' User tags are indexed from 1 up to UserTags.Count.
            For i As Integer = 1 To _preferences.UserTags.Count
                ' This is a prefix test too, so a user tag named "note" also matches a line
                ' beginning "@notes".
                If (text.StartsWith("@" & _preferences.UserTags(i).Name)) Then
                    boolSeeOrError = True
                    Exit For
                End If
            Next

        End If

        Return boolSeeOrError
    End Function
    ''' <summary>
    ''' Reshapes a raw, untrimmed continuation line before it is appended after a vbCr. The two
    ''' named indent modes return the line unchanged. In any other mode, a line without a leading
    ''' apostrophe is left-trimmed and given one leading space, so "    more" becomes " more". A
    ''' line with a leading apostrophe loses it and gains a space only when no blank follows:
    ''' "'more" becomes " more", while "'  more" becomes "  more".
    ''' </summary>
    Private Function FormatContinuationLine(ByVal text As String) As String
        ' The result starts as text, so under On Error Resume Next a failure yields either the
        ' input or the last value assigned to the result.
        On Error Resume Next
        FormatContinuationLine = text
        Select Case _projectProfile.indentMode
            Case ModeDocmanInternal
                Exit Function
            Case ModePreserveLeadingChars
                FormatContinuationLine = text
            Case Else
                If FormatContinuationLine.StartsWith("'") = False Then
                    FormatContinuationLine = LTrim(FormatContinuationLine)
                    FormatContinuationLine = " " + FormatContinuationLine
                Else
                    FormatContinuationLine = Mid(FormatContinuationLine, 2)
                    If Len(FormatContinuationLine) = Len(LTrim(FormatContinuationLine)) Then
                        FormatContinuationLine = " " & FormatContinuationLine
                    End If
                End If
        End Select
    End Function
    ''' <summary>
    ''' Deletes every CR, LF and space character, so "Foo(a, b)" becomes "Foo(a,b)". If anything
    ''' throws, the input is returned unchanged.
    ''' </summary>
    Private Function RemoveWhitespace(ByVal text As String) As String
        Dim sbResult As StringBuilder

        Try
            sbResult = New StringBuilder(text)
            sbResult.Replace(vbCr, String.Empty)
            sbResult.Replace(vbLf, String.Empty)
            sbResult.Replace(" ", String.Empty)

            Return sbResult.ToString
        Catch
            Return text
        End Try

    End Function
    Friend Function GetSeeAlso() As EntryCollection Implements IProjectDocumentation.GetSeeAlso
        Dim result As New EntryCollection
        For Each line As String In CommentLines
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@see")) Then
                line = Mid(line, 5)
                line = Trim(line)
                If Len(line) = 0 Then Continue For
                Dim i As Integer = Me.FindListItemEnd(line)
                Dim refDrMemRef As New DocReference(Repository)
                If (i = 0) Then
                    refDrMemRef.CrefName = line
                Else
                    refDrMemRef.CrefName = Microsoft.VisualBasic.Left(line, i - 1)
                    refDrMemRef.Label = Trim(Mid(line, i))
                End If

                If refDrMemRef.PrefixStripped.Length = 0 Then
                    'argument is not a full memberID with prefix
                    refDrMemRef.CrefName = RemoveWhitespace(refDrMemRef.CrefName)
                End If

                ' A failed Add is ignored, so the remaining @see lines are still processed.
                Try
                    result.Add(refDrMemRef)
                Catch
                End Try
            End If
        Next

        Return result
    End Function
    Public Function GetExceptions() As EntryCollection Implements IProjectDocumentation.GetExceptions
        Dim result As New EntryCollection
        Try
            'cycle thru stream
            For i As Integer = 1 To CommentLines.Count
                Dim line As String = CommentLines(i)
                line = Trim(line)
                line = StringHelper.TrimLeadingBlanks(line)
                If line.StartsWith("@exception") Then

                    line = Mid(line, Len("@exception") + 1)
                    line = Trim(line)

                    Dim intTagEndIdx As Integer = FindListItemEnd(line)
                    Dim refDrThrowExcp As New DocReference(Repository)
                    If (intTagEndIdx <> 0) Then
                        refDrThrowExcp.CrefName = Microsoft.VisualBasic.Left(line, intTagEndIdx - 1)
                        refDrThrowExcp.Label = Trim(Mid(line, intTagEndIdx))
                    Else
                        refDrThrowExcp.CrefName = line
                    End If

                    'remove all spaces&tabs from Name (it could occur for ctors)
                    '"Name" property must include a namespace name even if its same as base object namespace name.
                    refDrThrowExcp.CrefName = RemoveWhitespace(refDrThrowExcp.CrefName)

                    i += 1
                    Do While (i <= CommentLines.Count)
                        line = CommentLines(i)
                        If IsTagLine(line) Then Exit Do
                        line = FormatContinuationLine(line)
                        refDrThrowExcp.Label = refDrThrowExcp.Label + vbCr + line
                        i += 1
                    Loop
                    'Exit while loop
                    i -= 1

                    Try
                        result.Add(refDrThrowExcp)
                    Catch
                    End Try
                End If
            Next
        Catch
            Return New EntryCollection
        End Try

        Return result
    End Function
    Public Function GetPermissions() As EntryCollection Implements IProjectDocumentation.GetPermissions

        Return New EntryCollection() 'we don't support any equivalent tag in VB.NET

    End Function
    Public Function GetIncludes() As Zalnolor.CommentEditor.IncludeInfoCollection Implements IProjectDocumentation.GetIncludes

        Return New Zalnolor.CommentEditor.IncludeInfoCollection

    End Function
    Friend Function GetTypeParams() As EntryCollection Implements IProjectDocumentation.GetTypeParams
        Dim result As New EntryCollection
        Try
            For i As Integer = 1 To CommentLines.Count
                Dim line As String = CommentLines(i)
                line = Trim(line)
                line = StringHelper.TrimLeadingBlanks(line)
                If line.StartsWith("@typeparam") Then

                    line = Mid(line, "@typeparam".Length + 1)
                    line = Trim(line)

                    Dim intTagEndIdx As Integer = Me.FindFirstSeparator(line)
                    Dim refDrTypeParam As New DocReference(Me.Repository)
                    refDrTypeParam.UseRawText = True
                    If intTagEndIdx = 0 Then
                        refDrTypeParam.ParameterName = line
                    Else
                        refDrTypeParam.ParameterName = Microsoft.VisualBasic.Left(line, intTagEndIdx - 1)
                        refDrTypeParam.Label = Trim(Mid(line, intTagEndIdx))
                    End If

                    i += 1
                    Do While i <= CommentLines.Count
                        line = CommentLines(i)
                        If Me.IsTagLine(line) Then
                            Exit Do
                        End If
                        line = Me.FormatContinuationLine(line)
                        refDrTypeParam.Label = refDrTypeParam.Label + vbCr + line
                        i += 1
                    Loop
                    i -= 1
                    ' The entry is keyed by parameter name so the second pass can look
                    ' descriptions up. Any failure in this pass returns an empty collection.
                    result.AddWithKey(refDrTypeParam, refDrTypeParam.ParameterName)
                End If
            Next
        Catch
            Return New EntryCollection
        End Try

        Try
            ' If Member is Nothing, this line throws, and the Catch returns an empty collection.
            Dim typeParams As TypeParamCollection = Me.Member.GetTypeParamCollection
            If typeParams.Count > 0 Then
                'typeParams to EntryCollection
                Dim resultTypeParams As New EntryCollection
                For Each tparam As ParamInfo In typeParams
                    Dim refDrTypeParam As New DocReference(Me.Repository)
                    refDrTypeParam.UseRawText = True
                    refDrTypeParam.ParameterName = tparam.Name

                    Dim tParamDescription As String = String.Empty
                    ' Any failure of this lookup leaves the description empty instead of ending
                    ' the method.
                    Try
                        tParamDescription = result(tparam.Name).Label
                    Catch
                    End Try

                    refDrTypeParam.Label = tParamDescription
                    refDrTypeParam.CrefName = refDrTypeParam.ParameterName

                    resultTypeParams.Add(refDrTypeParam)
                Next
                Return resultTypeParams
            Else
                Return New EntryCollection
            End If
        Catch
            Return New EntryCollection
        End Try
    End Function
    Friend Function GetParams() As EntryCollection Implements IProjectDocumentation.GetParams
        Dim result As New EntryCollection
        Try
            'cycle thru stream
            For i As Integer = 1 To CommentLines.Count
                Dim line As String = CommentLines(i)
                line = Trim(line)
                line = StringHelper.TrimLeadingBlanks(line)
                If (line.StartsWith("@param")) Then

                    ' "@param" is six characters, so the 1-based Mid from 7 starts right after the
                    ' tag.
                    line = Mid(line, 7)
                    line = Trim(line)

                    Dim intTagEndIdx As Integer = FindFirstSeparator(line)
                    Dim refDrParam As New DocReference(Repository)
                    If (intTagEndIdx <> 0) Then
                        refDrParam.ParameterName = Microsoft.VisualBasic.Left(line, intTagEndIdx - 1)
                        refDrParam.Label = Trim(Mid(line, intTagEndIdx))
                    Else
                        refDrParam.ParameterName = line
                    End If

                    i += 1
                    'scan next lines
                    Do While (i <= CommentLines.Count)
                        line = CommentLines(i)
                        If IsTagLine(line) Then Exit Do
                        line = FormatContinuationLine(line)
                        refDrParam.Label = refDrParam.Label + vbCr + line
                        i += 1
                    Loop
                    'Exit from while loop
                    i -= 1

                    result.AddWithKey(refDrParam, refDrParam.ParameterName)
                End If
            Next
        Catch
            Return New EntryCollection
        End Try

        Try
            'If object is of "method-like" type then create new DR collection
            'with ParamArray parameters prepared for XML output
            If TypeOf Member Is MethodMember Or TypeOf Member Is PropertyDocumenter Or TypeOf Member Is EventMember Or TypeOf Member Is MethodDocumentation Or TypeOf _
             Member Is DelegateMember Then

                Dim drResult As New EntryCollection

                Dim boolParamListIsOptional As Boolean = False
                'find out whether this is an overload with strict param list
                '(if one of params is optional, all params should be optional)
                For Each methodParam As ParamInfo In Member.GetParamCollection
                    If methodParam.IsOptional Then
                        boolParamListIsOptional = True
                        Exit For
                    End If
                Next

                For Each methodParam As ParamInfo In Member.GetParamCollection

                    Dim refDrParam As New DocReference(Repository)
                    refDrParam.ParameterName = methodParam.Name
                    ' Suppose a is required and b is optional with default "5". Then a gets
                    ' "$PARAM-REQUIRED$" and b gets "$PARAM-OPTIONAL$$PARAM-DEFAULT-VALUE-IS$5.".
                    ' When no parameter is optional, every label starts empty.
                    If boolParamListIsOptional = True Then
                        'all params will be OPTIONAL
                        If methodParam.IsOptional = False Then
                            refDrParam.Label = "$PARAM-REQUIRED$"
                        Else
                            refDrParam.Label = "$PARAM-OPTIONAL$"
                            ' Length is converted to Boolean, so any non-empty default is
                            ' appended. Each "$" in the default is doubled, so "$x" is written as
                            ' "$$x".
                            If methodParam.DefaultValue.Length Then
                                refDrParam.Label = refDrParam.Label & "$PARAM-DEFAULT-VALUE-IS$" & _
                                                      methodParam.DefaultValue.Replace("$", "$$") & "."
                            End If
                        End If
                    End If
                    If methodParam.IsParamArray Then
                        refDrParam.Label = refDrParam.Label & " ParamArray, comma-delimited list of values."
                    End If

                    Dim paramDescription As String = String.Empty
                    Try
                        'find "comment descr." of current method-like parameter
                        paramDescription = result(methodParam.Name).Label
                    Catch
                    End Try

                    'needed to correctly display all cases
                    paramDescription = StripRequiredOptionalPrefix(paramDescription)

                    'By default the XML format includes parameter name at the beginning of parameter.
                    'This is different from VB.NET behavior but OK for XML doc.
                    refDrParam.Label = refDrParam.Label + " " + paramDescription
                    ' The final label is the prefix, a space, then the description. With no
                    ' documented description, the label ends in that single space.
                    refDrParam.CrefName = refDrParam.ParameterName
                    drResult.Add(refDrParam)
                Next

                Return drResult
            Else
                Return New EntryCollection
            End If
        Catch
            Return New EntryCollection
        End Try
    End Function
    ''' <summary>
    ''' Removes a leading "Required. " or "Optional. ", exactly ten characters. For optional text it
    ''' also removes a following "Default value is ..." sentence, then a leading ParamArray
    ''' sentence. Text that starts with neither prefix is returned unchanged. When
    ''' boolParamListIsOptional is True, only the ParamArray sentence is considered. For example,
    ''' "Optional. Default value is 5. Count" gives " Count".
    ''' </summary>
    Friend Shared Function StripParamPrefix(ByVal paramDescription As String, Optional ByVal boolParamListIsOptional As Boolean = False) As String
        Dim result As String = "" 'output string
        Dim boolIsOptional As Boolean = False

        If boolParamListIsOptional = True Then
            'we don't need to complicate things here because all params will be OPTIONAL in XML
            result = paramDescription

        Else
            Select Case Microsoft.VisualBasic.Left(paramDescription, 10)
                Case "Required. "
                    result = Mid(paramDescription, 11)
                Case "Optional. "
                    result = Mid(paramDescription, 11)
                    boolIsOptional = True
                Case Else
                    Return paramDescription
            End Select
        End If

        If boolIsOptional Then

            Dim idx As Integer = InStr(result, ".")
            ' idx is converted to Boolean, so the branch runs whenever the text contains a period,
            ' and the cut goes through that first period.
            If idx Then
                If result.StartsWith("Default value is ") Then
                    result = Mid(result, idx + 1)
                End If
            End If

        End If
        If result.StartsWith("ParamArray, comma-delimited list of values.") Then
            result = Mid(result, Len("ParamArray, comma-delimited list of values.") + 1)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Removes the "Required. " or "Optional. " lead-in only when the next sentence is a single
    ''' identifier accepted by IsIdentifierPhrase. Otherwise, or when there is no period, the
    ''' original text is returned whole. "Required. Integer. The count" yields " The count".
    ''' "Required. The count of items." is returned as is, because "The count of items" contains
    ''' spaces.
    ''' </summary>
    Private Function StripRequiredOptionalPrefix(ByVal paramDescription As String, Optional ByVal boolParamListIsOptional As Boolean = False) As String
        Dim paramDescriptionTrimmed As String 'input string (first 11 characters are cut)
        Dim boolIsOptional As Boolean = False

        If boolParamListIsOptional = True Then
            'we don't need to complicate things here because all params will be OPTIONAL in XML
            paramDescriptionTrimmed = paramDescription
        Else
            Select Case Microsoft.VisualBasic.Left(paramDescription, 10) 'first 10 characters + space
                Case "Required. "
                    paramDescriptionTrimmed = Mid(paramDescription, 11)
                Case "Optional. "
                    paramDescriptionTrimmed = Mid(paramDescription, 11)
                    boolIsOptional = True
                Case Else
                    Return paramDescription
            End Select
        End If

        'find position of EOS in paramDescriptionTrimmed
        Dim intIdxPeriod As Integer = InStr(1, paramDescriptionTrimmed, ".")
        If intIdxPeriod = 0 Then Return paramDescription
        If IsIdentifierPhrase(Trim(Microsoft.VisualBasic.Left(paramDescriptionTrimmed, intIdxPeriod - 1))) = False Then _
            Return paramDescription

        'return the rest of string without "Required." / "Optional." part
        If boolIsOptional Then

            ' Take "Optional. Integer. Default value is 5. The count". The trimmed text has its
            ' first period at 8 and the next at 28, and the 18 characters after the first period
            ' equal " Default value is ". The cut therefore moves to 28, and " The count" is
            ' returned.
            Dim intIdxNextPeriod As Integer = InStr(intIdxPeriod + 1, paramDescriptionTrimmed, ".")
            If intIdxNextPeriod Then
                If Mid(paramDescriptionTrimmed, intIdxPeriod + 1, 18).Equals(" Default value is ") Then
                    intIdxPeriod = intIdxNextPeriod
                End If
            End If

        End If

        Return Mid(paramDescriptionTrimmed, intIdxPeriod + 1)
    End Function
    ''' <summary>
    ''' Accepts one exact ParamArray sentence. Otherwise it accepts a case-insensitive identifier of
    ''' at most 255 characters: a letter from a to z first, then letters, digits or underscores,
    ''' after any trailing " object" is dropped. "Form object" passes as "form", while an empty
    ''' string fails the first-character test.
    ''' </summary>
    Private Function IsIdentifierPhrase(ByVal text As String) As Boolean
        Dim strFirstChar As String
        Dim i As Integer

        '                |--full sentence--|
        If text.Equals("ParamArray, comma-delimited list of Variant values") Then _
            Return True

        'cut off "object" suffix
        If (text.EndsWith(" object")) Then text = Microsoft.VisualBasic.Left(text, Len(text) - 7)

        text = LCase(text)

        'check FIRST character (must be letter)
        strFirstChar = Microsoft.VisualBasic.Left(text, 1)
        ' Exit Function returns the default value, False.
        If strFirstChar.CompareTo("a") < 0 Or strFirstChar.CompareTo("z") > 0 Then Exit Function

        'check LATER characters (must be letters or numbers or underscores, no spaces)
        'and the whole phrase can't have more than 255 chars
        If (Len(text) <= 255) Then
            For i = 2 To Len(text)
                strFirstChar = Mid(text, i, 1)
                If strFirstChar.CompareTo("a") < 0 Or strFirstChar.CompareTo("z") > 0 Then
                    If strFirstChar.CompareTo("0") < 0 Or strFirstChar.CompareTo("9") > 0 Then
                        ' CompareTo returns 0 only for "_", so any nonzero result rejects the
                        ' character.
                        If strFirstChar.CompareTo("_") Then
                            Exit Function
                        End If
                    End If
                End If
            Next

            Return True
        Else
            Return False
        End If
    End Function
    Friend Function GetSettingsLists() As List(Of EntryCollection) Implements IProjectDocumentation.GetSettingsLists

        Dim strPropName As String = String.Empty
        Dim strEventName As String = String.Empty
        Dim strMethodName As String = String.Empty

        Dim drsResult As New List(Of EntryCollection)
        Dim propDrCollection As New EntryCollection
        Dim eventDrCollection As New EntryCollection
        Dim methodDrCollection As New EntryCollection
        drsResult.Add(propDrCollection)
        drsResult.Add(eventDrCollection)
        drsResult.Add(methodDrCollection)

        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If line.StartsWith("@set") Then

                line = Mid(line, 5)
                line = Trim(line)

                Dim refDrObject As New DocReference(Repository)
                Dim strObject As String
                Dim intTagEndIdx As Integer = FindFirstSeparator(line)
                ' With no separator, the whole rest becomes the object name and line stays as it
                ' is. The next search then finds nothing, so the constant name stays empty.
                If intTagEndIdx = 0 Then
                    strObject = line
                    refDrObject.ParameterName = line
                Else
                    strObject = Trim(Microsoft.VisualBasic.Left(line, intTagEndIdx - 1))
                    refDrObject.ParameterName = strObject
                    line = Trim(Mid(line, intTagEndIdx))
                End If

                intTagEndIdx = FindFirstSeparator(line)
                If intTagEndIdx <> 0 Then
                    refDrObject.ConstantName = Trim(Microsoft.VisualBasic.Left(line, intTagEndIdx - 1))
                    line = Trim(Mid(line, intTagEndIdx))
                Else
                    refDrObject.ConstantName = String.Empty
                End If

                intTagEndIdx = FindTokenEnd(line)
                If intTagEndIdx <> 0 Then
                    refDrObject.ConstantValue = Trim(Microsoft.VisualBasic.Left(line, intTagEndIdx - 1))
                    refDrObject.Label = Trim(Mid(line, intTagEndIdx))
                Else
                    refDrObject.ConstantValue = String.Empty
                End If

                i += 1
                Do While i <= CommentLines.Count
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    refDrObject.Label = refDrObject.Label + vbCr + line
                    i += 1
                Loop
                i -= 1

                refDrObject.CrefName = refDrObject.ParameterName

                ' Names are compared exactly, so names that differ only in case count as distinct
                ' objects. An empty object name equals any slot that is not yet assigned and goes
                ' to the first such collection.
                If strPropName.Equals(strObject) Then
                    propDrCollection.Add(refDrObject)
                ElseIf strEventName.Equals(strObject) Then
                    eventDrCollection.Add(refDrObject)
                ElseIf strMethodName.Equals(strObject) Then
                    methodDrCollection.Add(refDrObject)
                Else
                    If strPropName.Length = 0 Then
                        strPropName = strObject
                        propDrCollection.Add(refDrObject)
                    ElseIf strEventName.Length = 0 Then
                        strEventName = strObject
                        eventDrCollection.Add(refDrObject)
                    ElseIf strMethodName.Length = 0 Then
                        strMethodName = strObject
                        methodDrCollection.Add(refDrObject)
                    Else
                        ' Only the grouping is skipped here. The continuation lines were already
                        ' consumed, so scanning resumes at the next tag.
                        Continue For
                    End If
                End If
            End If
        Next

        Return drsResult
    End Function
    ''' <summary>
    ''' Returns the untagged text before the first tag line. Only the first line goes through
    ''' FormatFirstLine; the rest go through FormatContinuationLine. Lines are joined with vbCr and the
    ''' trailing vbCr is dropped.
    ''' </summary>
    Friend Function GetSummary() As String Implements IProjectDocumentation.GetSummary
        Dim boolFirstRecord As Boolean = True
        Dim strResult As String = String.Empty
        For Each line As String In CommentLines
            ' Lines are handed to the formatters untrimmed. If the very first line is a tag, the
            ' summary is empty.
            If (IsTagLine(line)) Then Exit For
            If boolFirstRecord Then
                line = FormatFirstLine(line)
                boolFirstRecord = False
            Else
                line = FormatContinuationLine(line)
            End If
            strResult = strResult + line + vbCr
        Next

        'Make sure that length of "rem"-comment reflects only the info from current comment stream
        If (strResult.EndsWith(vbCr)) Then strResult = Microsoft.VisualBasic.Left(strResult, Len(strResult) - 1)

        Return strResult
    End Function
    Friend Function GetOverloadsSummary() As String Implements IProjectDocumentation.GetOverloadsSummary

        Return String.Empty 'VB.NET comments doesn't have ID of referenced element.
        'Pls note that this is different from C# comments, which has "cref" attribute
        'usually on the same line as the comment keyword itself.

    End Function
    Friend Function GetExample() As String Implements IProjectDocumentation.GetExample
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If line.StartsWith("@example") Then

                line = Mid(line, Len("@example") + 1)
                line = Trim(line)

                Dim strExampleDescr As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strExampleDescr = strExampleDescr + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strExampleDescr
                Exit For
            End If
        Next

        Return strResult
    End Function

    Friend Function GetOverloadsExample() As String Implements IProjectDocumentation.GetOverloadsExample

        Return String.Empty 'VB doesn't support "example" tag

    End Function

    Friend Function GetRemarks() As String Implements IProjectDocumentation.GetRemarks
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If line.StartsWith("@rem") Then

                line = Mid(line, 5)
                line = Trim(line)

                Dim strRemDescr As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strRemDescr = strRemDescr + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strRemDescr
                Exit For
            End If
        Next

        Return strResult
    End Function

    Friend Function GetOverloadsRemarks() As String Implements IProjectDocumentation.GetOverloadsRemarks

        Return String.Empty 'supported by Summary-object id ("summary = description" on the same comment stream line)

    End Function
    Friend Function GetReturns() As String Implements IProjectDocumentation.GetReturns
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@return")) Then

                line = Mid(line, 8)
                line = Trim(line)

                Dim strReturnDescr As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strReturnDescr = strReturnDescr + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strReturnDescr
                Exit For
            End If
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' Same text as GetReturns.
    ''' </summary>
    Friend Function GetValue() As String Implements IProjectDocumentation.GetValue

        Return GetReturns()

    End Function

    Friend Function GetAuthor() As String Implements IProjectDocumentation.GetAuthor
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@author")) Then

                line = Mid(line, 8)
                line = Trim(line)

                Dim strResultTmp As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strResultTmp = strResultTmp + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strResultTmp
                Exit For
            End If
        Next

        Return strResult
    End Function
    Friend Function GetRevision() As String Implements IProjectDocumentation.GetRevision
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@revision")) Then

                line = Mid(line, 10)
                line = Trim(line)

                Dim strResultTmp As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strResultTmp = strResultTmp + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strResultTmp
                Exit For
            End If
        Next

        Return strResult
    End Function

    Friend Function GetVersion() As String Implements IProjectDocumentation.GetVersion
        'cycle thru stream
        Dim strResult As String = String.Empty
        For i As Integer = 1 To CommentLines.Count
            Dim line As String = CommentLines(i)
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@version")) Then

                line = Mid(line, 9)
                line = Trim(line)

                Dim strResultTmp As String = line

                i += 1
                Do While (i <= CommentLines.Count)
                    line = CommentLines(i)
                    If (IsTagLine(line)) Then Exit Do
                    line = FormatContinuationLine(line)
                    strResultTmp = strResultTmp + vbCr + line
                    i += 1
                Loop
                i -= 1

                strResult = strResultTmp
                Exit For
            End If
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' Produces one entry per configured user tag, in configuration order, whether or not the
    ''' comment uses that tag. Label comes from the tag definition, and Qualifier holds the tag's
    ''' text, or an empty string when the tag is absent. An exception stops the loop but keeps the
    ''' entries already added.
    ''' </summary>
    Friend Function GetUserTags() As EntryCollection Implements IProjectDocumentation.GetUserTags
        Dim drs As New EntryCollection
        Try
            For i As Integer = 1 To _preferences.UserTags.Count

                Dim currentTag As UserTag = _preferences.UserTags(i)

                Dim dr As New DocReference(Repository)
                dr.Label = currentTag.Label
                dr.Qualifier = ReadUserTagText(i)

                drs.Add(dr)
            Next
        Catch
        End Try
        Return drs
    End Function

    ''' <summary>
    ''' Returns the first block for the user tag at the 1-based tagIndex, with the same continuation
    ''' rule as the built-in tags.
    ''' </summary>
    Private Function ReadUserTagText(ByVal tagIndex As Integer) As String
        Dim tagName As String = _preferences.UserTags(tagIndex).Name
        ' Length is converted to Boolean, so only a non-empty name leads to a scan; an empty name
        ' returns an empty string at once.
        If (tagName.Length) Then
            Dim strResult As String
            'cycle thru stream

            Dim intStreamIdx As Integer
            For intStreamIdx = 1 To CommentLines.Count
                Dim strLine As String = CommentLines(intStreamIdx)
                strLine = Trim(strLine)
                strLine = StringHelper.TrimLeadingBlanks(strLine)

                'locate tag beginning
                If (strLine.StartsWith("@" & tagName)) Then

                    strLine = Mid(strLine, Len("@" & tagName) + 1)
                    strLine = Trim(strLine)

                    strResult = strLine

                    intStreamIdx += 1
                    'locate tag ending  (by finding another tag)
                    Do While (intStreamIdx <= CommentLines.Count)
                        strLine = CommentLines(intStreamIdx)
                        If (IsTagLine(strLine)) Then Exit Do
                        strLine = FormatContinuationLine(strLine)
                        strResult = strResult + vbCr + strLine

                        intStreamIdx += 1
                    Loop

                    Return strResult
                End If
            Next
            'tag not located
            Return String.Empty
        End If
        Return String.Empty

    End Function

    Friend Function GetIncludeSource() As String Implements IProjectDocumentation.GetIncludeSource
        Dim strResult As String = String.Empty
        For Each line As String In CommentLines
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@includesource")) Then
                line = Mid(line, Len("@includesource") + 1)
                strResult = Trim(line)
            End If
        Next

        Return strResult
    End Function

    Friend Function GetCompileWhen() As String Implements IProjectDocumentation.GetCompileWhen
        Dim strResult As String = String.Empty
        For Each line As String In CommentLines
            line = Trim(line)
            line = StringHelper.TrimLeadingBlanks(line)

            If (line.StartsWith("@compilewhen")) Then
                line = Mid(line, Len("@compilewhen") + 1)
                strResult = Trim(line)
            End If
        Next

        Return strResult
    End Function
    ''' <summary>
    ''' Always reports thread safety as not defined, with no static, instance or custom text.
    ''' </summary>
    Friend Function GetThreadSafety() As GenerationOptions Implements IProjectDocumentation.GetThreadSafety

        Dim ifDef As New GenerationOptions
        ifDef.IsDefined = False
        ifDef.IsStatic = False
        ifDef.IsInstance = False
        ifDef.CustomText = String.Empty

        Return ifDef

    End Function
    Friend Function GetUnknownTopLevelTags() As String Implements IProjectDocumentation.GetUnknownTopLevelTags
        Return String.Empty
    End Function
    ''' <summary>
    ''' When IsEnabled is False, this walks each $CODE$ ... $END-CODE$ block from left to right and
    ''' replaces its line breaks with $EOL$, while text outside the blocks is copied unchanged. When
    ''' IsEnabled is True, the text is returned untouched, because the setter then turns the markers
    ''' into XML tags.
    ''' </summary>
    Private Function ProtectCodeBlocks(ByVal text As String) As String

        Dim intIdxBegin As Integer = 1
        Dim intIdxEnd As Integer = 1
        Dim strAfterRapResult As String = String.Empty
        Dim strInPart As String = text
        Dim strCodePart As String = String.Empty
        Dim strBefore As String = text

        'IsEnabled = XMLENCODING, we don't need codeReplacement if XMLENCODING is set
        If (IsEnabled = False) Then

            Dim strResult As String = String.Empty

            Try
                Do
                    ' Both markers are searched only in the text not yet processed. If the end
                    ' marker is missing, or comes before the next begin marker, processing stops
                    ' and the rest is copied verbatim.
                    intIdxBegin = InStr(text, ("$" & "CODE$"))

                    'no CODE part
                    If (intIdxBegin = 0) Then
                        strResult = strResult + strInPart
                        Exit Do
                    End If

                    'search for end of CODE part
                    intIdxEnd = InStr(text, "$END-CODE$")

                    'no END-CODE part
                    If (intIdxEnd = 0) Then
                        strResult = strResult + strInPart
                        Exit Do
                    End If

                    If intIdxBegin > intIdxEnd Then
                        strResult = strResult + strInPart

                        Exit Do
                    End If

                    ' For "x$CODE$a" vbCr "b$END-CODE$y", this step appends "x" and then
                    ' "$CODE$a$EOL$b$END-CODE$". The loop continues on "y", which has no marker
                    ' and is appended as is.
                    strCodePart = Microsoft.VisualBasic.Left(text, intIdxBegin - 1) 'part before code
                    strInPart = Mid(text, intIdxEnd + Len("$END-CODE$")) 'part after code

                    'part with code
                    strAfterRapResult = Microsoft.VisualBasic.Left(text, intIdxEnd + Len("$END-CODE$") - 1)
                    strAfterRapResult = Mid(strAfterRapResult, intIdxBegin)

                    ' An "$EOL$" directly before a CR is collapsed first, so "a$EOL$" vbCr "b"
                    ' becomes "a$EOL$b" rather than "a$EOL$$EOL$b". CRLF is replaced before a lone
                    ' CR so that the pair yields a single $EOL$.
                    strAfterRapResult = strAfterRapResult.Replace("$EOL$" & vbCr, vbCr)
                    strAfterRapResult = strAfterRapResult.Replace(vbCrLf, "$EOL$")
                    strAfterRapResult = strAfterRapResult.Replace(vbCr, "$EOL$")

                    strResult = strResult + strCodePart + strAfterRapResult

                    text = strInPart

                    Continue Do

                Loop

            Catch
                ' On any failure the whole input is restored, and the partly built output is
                ' discarded.
                strResult = strBefore
            End Try

            Return strResult

        End If
        Return text
    End Function
End Class
