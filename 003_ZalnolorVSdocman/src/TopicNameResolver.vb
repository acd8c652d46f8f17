' Turns code-member and custom-topic identifiers into help topic file names and link targets, and
' resolves cref strings from doc comments to members held in a CommentRepository. File names come
' either from an "frlrf" scheme built from the dotted id or from a hex form of CrefIndex, and the
' project's fileNamingConvention toggle picks between them. Link targets depend on LinkStyle; the
' Msdn style reads a shared dictionary that is loaded once, on first use, from MsdnLinks.txt
' beside the executing assembly. Cref resolution first tries an exact repository lookup, then
' widens the search through the member's namespace, parent type, file imports and the method and
' property tables.
Imports EnvDTE

Friend Class TopicNameResolver

  ''' <summary>
  ''' ResolveLinkTarget gives Msdn its own path and returns Literal, Verbatim and Unformatted
  ''' unchanged; Standard and any other value get the frlrf conversion.
  ''' </summary>
  Friend Enum LinkStyle
    Standard = 0
    Literal = 1
    Msdn = 2
    Verbatim = 3
    Unformatted = 4
  End Enum

  ''' <summary>
  ''' Stays Nothing until the first LookupMsdnLink call and is never reloaded after that, so a
  ''' missing or unreadable file leaves the dictionary empty or partly filled for the rest of the
  ''' process.
  ''' </summary>
  Private Shared msdnLinks As Dictionary(Of String, String) = Nothing

  ''' <summary>
  ''' The check is case-sensitive and needs the trailing dot, so "System.IO" gives True while
  ''' "System" alone gives False; each comparison with True just yields the StartsWith result.
  ''' </summary>
  Friend Shared Function IsFrameworkNamespace(ByVal namespaceName As String) As Boolean
    Dim expected As Boolean = True
    Dim expectedOther As Boolean = True
    Return (expected = namespaceName.StartsWith("System.") OrElse expectedOther = namespaceName.StartsWith("Microsoft.") OrElse expectedOther = namespaceName.StartsWith("accessibility.") OrElse expectedOther = namespaceName.StartsWith("uiautomationclientsideproviders.") OrElse expectedOther = namespaceName.StartsWith("xamlgeneratednamespace."))
  End Function

  Friend Shared Function GetCrefKey(ByVal member As CodeMember2) As String
    Return member.CrefPrefix & member.UniqueCrefId
  End Function

  Friend Shared Function GetTopicFileName(ByVal member As CodeMember2) As String
    Return BuildTopicFileName(member)
  End Function

  ''' <summary>
  ''' Drops the first two characters of the id, which must therefore be at least two long, then
  ''' removes the dots: "T:My.Guide" becomes "frlrfMyGuideCustomTopic".
  ''' </summary>
  Friend Shared Function GetCustomTopicFileName(ByVal topic As Topic2) As String
    Dim id As String = topic.Id
    id = id.Substring(2)
    Return "frlrf" & id.Replace(".", "") & "CustomTopic"
  End Function

  Friend Shared Function BuildTopicFileName(ByVal member As CodeMember2) As String
    Dim id As String = member.UniqueCrefId
    ' The first character of CrefPrefix picks the scheme, and an empty prefix throws; "N" with
    ' "My.Ns" gives "frlrfMyNs", "T" with "My.List*" gives "frlrfMyListClassTopic", and any
    ' unlisted kind gives an empty string.
    Select Case member.CrefPrefix.Chars(0)
      Case "N"c
        Return "frlrf" & id.Replace(".", "")
      Case "T"c
        Return "frlrf" & id.Replace(".", "").Replace("*", "") & "ClassTopic"
      Case "F"c, "P"c, "M"c, "E"c
        Return GetMemberTopicFileName(id, member)
      Case Else
        Return String.Empty
    End Select
  End Function

  Friend Shared Function ResolveLinkTarget(ByVal cref As String, ByVal style As LinkStyle) As String
    ' "O:" is rewritten so that overload crefs pass through every style in a single "Overload:"
    ' form.
    If cref.StartsWith("O:") Then
      cref = "Overload:" & cref.Substring(2)
    End If
    Select Case style
      Case LinkStyle.Msdn
        Return LookupMsdnLink(cref)

      Case LinkStyle.Literal, LinkStyle.Verbatim, LinkStyle.Unformatted
        Return cref

      Case Else
        ' Generic arity is removed before naming: a type like "T:My.List`1" is cut at the backtick
        ' to "T:My.List", while the regex turns "M:My.List`1.Add(``0)" into "M:My.List.Add()".
        Dim backtickIndex As Integer = cref.IndexOf("`"c)
        If (backtickIndex >= 0) Then
          If cref.StartsWith("T:") Then
            cref = cref.Substring(0, backtickIndex)
          Else
            cref = System.Text.RegularExpressions.Regex.Replace(cref, "`+\d+", "")
          End If
        End If
        ' The kind is read before the prefix is stripped; for "Overload:" it would be 'O', so it
        ' is forced to 'M' below.
        Dim kind As Char = cref.Chars(0)
        If cref.StartsWith("Overload:") Then
          cref = cref.Substring("Overload:".Length)
          kind = "M"c
        Else
          cref = cref.Substring(2)
        End If
        Select Case (kind)
          Case "N"c
            Return ("frlrf" & cref.Replace(".", ""))

          Case "T"c
            Return ("frlrf" & cref.Replace(".", "").Replace("*", "") & "ClassTopic")

          Case "F"c, "M"c, "P"c, "E"c
            ' Unlike GetMemberTopicFileName, no overload number or operator suffix is added, so a
            ' link resolves to the unnumbered member topic name.
            Return GetMemberLinkTopicName(cref)

          Case Else
            Return ""
        End Select
    End Select
  End Function

  Friend Shared Function LookupMsdnLink(ByVal cref As String) As String
    Dim link As String
    If cref.StartsWith("O:") Then
      cref = "Overload:" & cref.Substring(2)
    End If
    If (msdnLinks Is Nothing) Then
      msdnLinks = New Dictionary(Of String, String)
      Try
        Dim folder As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location)
        folder = IO.Path.Combine(folder, "MsdnWebLinks\")
        Dim path As String = IO.Path.Combine(folder, "MsdnLinks.txt")
        ' Each line is split on '='; a line with no '=' throws, and the empty Catch then ends
        ' loading with only the entries read so far, while a repeated key keeps the last value.
        Using reader As IO.StreamReader = IO.File.OpenText(path)
          Do While (reader.Peek > -1)
            Dim parts() As String = reader.ReadLine.Split(New Char() {"="c})
            msdnLinks.Item(parts(0)) = parts(1)
          Loop
          reader.Close()
        End Using
      Catch ex As Exception
      End Try
    End If
    ' Lookup is lowercased, so the keys in the file must be lowercase to ever match.
    cref = cref.ToLower
    Dim index As Integer
    If Not msdnLinks.TryGetValue(cref, link) Then
      ' Fallback when no entry exists: drop everything up to the first colon and from the first
      ' parenthesis, so "M:System.String.Concat(System.Object)" becomes "system.string.concat".
      link = cref
      index = link.IndexOf(":"c)
      If (index >= 0) Then
        link = link.Substring((index + 1))
      End If
      index = link.IndexOf("("c)
      If (index >= 0) Then
        link = link.Substring(0, index)
      End If
      Return link
    End If
    Return link
  End Function

  Private Shared Function GetMemberTopicFileName(ByVal id As String, ByVal member As CodeMember2) As String
    Dim operatorSuffix As String = String.Empty
    ' Text after the last '~' is kept, without dots, and appended at the end so that names which
    ' differ only after the tilde stay distinct.
    Dim index As Integer = id.LastIndexOf("~"c)
    If (index >= 0) Then
      operatorSuffix = id.Substring((index + 1)).Replace(".", String.Empty)
    End If
    ' ".#c" marks a constructor id, so "My.Type.#ctor(System.Int32)" becomes the member path
    ' "My.Type.ctor".
    index = id.IndexOf(".#c")
    Dim memberPath As String
    If (index >= 0) Then
      memberPath = (id.Substring(0, index) & ".ctor")
    Else
      index = id.IndexOf("("c)
      If (index < 0) Then
        memberPath = id
      Else
        memberPath = id.Substring(0, index)
      End If
    End If
    ' The overload number is one plus the count of same-named members with a smaller CrefIndex;
    ' with overloads at CrefIndex 4, 7 and 9, the member at 7 gets "2", and an empty collection
    ' leaves the number blank.
    Dim sameNamed As CodeMemberCollection = member.Repository.FindSameNamedElements(member)
    Dim overloadNumber As String = String.Empty
    Try
      If (sameNamed.Count > 0) Then
        Dim position As Integer = 1
        For Each other As CodeMember2 In sameNamed
          If (other.CrefIndex < member.CrefIndex) Then
            position += 1
          End If
        Next
        overloadNumber = position.ToString
      End If
    Catch ex As Exception
    End Try
    ' The member path must contain a dot, or Substring(0, -1) throws; "My.Type.Add" with overload
    ' 2 gives "frlrfMyTypeClassAddTopic2".
    index = memberPath.LastIndexOf("."c)
    Dim typePath As String = memberPath.Substring(0, index)
    Dim memberName As String = memberPath.Substring((index + 1))
    Return ("frlrf" & typePath.Replace(".", "") & "Class" & memberName & "Topic" & overloadNumber & operatorSuffix)
  End Function

  Private Shared Function GetMemberLinkTopicName(ByVal id As String) As String
    Dim memberPath As String
    Dim index As Integer = id.IndexOf(".#c")
    If (index < 0) Then
      index = id.IndexOf("("c)
      If (index < 0) Then
        memberPath = id
      Else
        memberPath = id.Substring(0, index)
      End If
    Else
      memberPath = (id.Substring(0, index) & ".ctor")
    End If
    index = memberPath.LastIndexOf("."c)
    Dim typePath As String = memberPath.Substring(0, index)
    Dim memberName As String = memberPath.Substring((index + 1))
    Return ("frlrf" & typePath.Replace(".", "") & "Class" & memberName & "Topic")
  End Function

  ''' <summary>
  ''' CrefIndex 255 gives "topic_00000000000000FF"; if Format throws, the result is just "topic_".
  ''' </summary>
  Friend Shared Function GetHexTopicName(ByVal member As CodeMember2) As String
    Dim topicName As String
    Try
      topicName = "topic_"
      topicName &= Format(member.CrefIndex, "X16")
    Catch ex As Exception
    End Try
    Return topicName
  End Function

  Friend Shared Function GetHexItemTopicName(ByVal topic As Topic2) As String
    Dim topicName As String
    Try
      topicName = "topic_"
      topicName &= Format(topic.CrefIndex, "X16")
    Catch ex As Exception
    End Try
    Return topicName
  End Function

  ''' <summary>
  ''' Returns Nothing when the setting is neither Off nor On or when reading it throws.
  ''' </summary>
  Friend Shared Function GetTopicFileNameByConvention(ByVal member As CodeMember2) As String
    Dim fileName As String
    Try
      Select Case member.ProjectSettings.fileNamingConvention
        Case Toggle.Off
          fileName = GetTopicFileName(member)
        Case Toggle.On
          fileName = GetHexTopicName(member)
      End Select
    Catch ex As Exception
    End Try
    Return fileName
  End Function

  ''' <summary>
  ''' Same selection as GetTopicFileNameByConvention, but driven by the topic's ProjectProfile.
  ''' </summary>
  Friend Shared Function GetCustomTopicFileNameByConvention(ByVal topic As Topic2) As String
    Dim fileName As String
    Try
      Select Case topic.ProjectProfile.fileNamingConvention
        Case Toggle.Off
          fileName = GetCustomTopicFileName(topic)
        Case Toggle.On
          fileName = GetHexItemTopicName(topic)
      End Select
    Catch ex As Exception
    End Try
    Return fileName
  End Function

  ''' <summary>
  ''' Yields the resolved member's UniqueCrefId, or the original cref when nothing is found; target
  ''' receives the found member or Nothing.
  ''' </summary>
  Friend Shared Function ResolveCrefId(ByVal repository As CommentRepository, ByVal member As CodeMember2, ByVal cref As String, ByRef target As CodeMember2) As String
    Dim resolvedId As String
    Try
      Dim found As CodeMember2 = ResolveCrefTarget(member, cref, repository)
      target = found
      resolvedId = If((found Is Nothing), cref, found.UniqueCrefId)
    Catch ex As Exception
      resolvedId = cref
    End Try
    Return resolvedId
  End Function

  Friend Shared Function ResolveCrefTarget(ByVal member As CodeMember2, ByVal cref As String, ByVal repository As CommentRepository) As CodeMember2
    Dim notFound As Boolean = False
    Dim found As CodeMember2 = Nothing
    Try
      ' Crefs starting with a quote or '^' are never resolved and come back as Nothing.
      If cref.StartsWith("""") OrElse cref.StartsWith("^") Then
        Return Nothing
      End If
      Dim prefix As String = String.Empty
      If (cref.Length > 1) Then
        prefix = cref.Substring(0, 2)
      End If
      Dim id As String = cref
      Select Case prefix
        Case "N:", "T:", "P:", "F:", "M:", "E:", "O:"
          id = cref.Substring(2)
        ' "!:" marks a reference that is already known to be unresolvable, so no search is made.
        Case "!:"
          Return Nothing
        Case Else
          If cref.StartsWith("Overload:") Then
            prefix = "Overload:"
            id = cref.Substring("Overload:".Length)
          Else
            prefix = String.Empty
          End If
      End Select
      Try
        ' The AllItems indexer is expected to throw for a missing id, and that exception starts
        ' the wider search below.
        found = repository.AllItems(id)
        Return found
      Catch lookupEx As Exception
        notFound = True
        ' Three cases follow: an id starting with "." is relative to the parent, an id without a
        ' dot before any parenthesis is unqualified, and anything else is qualified.
        If Not id.StartsWith(".") Then
          If Not IsQualifiedName(id) Then
            ' An unqualified type name is first tried in the member's own namespace, for example
            ' "List" in namespace "My" becomes "My.List".
            If (prefix = "T:") Or (prefix = String.Empty) Then
              found = FindTypeByName((member.NamespaceName & "." & id), repository)
              If (found IsNot Nothing) Then
                notFound = False
              End If
            End If
            If notFound Then
              Dim qualifiedId As String
              ' A type looks inside itself and any other member looks inside its parent; a hit
              ' whose prefix differs from an explicit one counts as not found.
              If (member.CrefPrefix = "T:") Then
                qualifiedId = (member.UniqueCrefId & "." & id)
              Else
                qualifiedId = (member.ParentCrefId & "." & id)
              End If
              Try
                found = repository.AllItems(qualifiedId)
                notFound = False
                If ((prefix.Length > 0) AndAlso (found IsNot Nothing)) Then
                  notFound = (prefix <> found.CrefPrefix)
                End If
              Catch qualifiedEx As Exception
                notFound = True
              End Try
            End If
            If notFound Then
              ' The imports of the member's source file are tried in order, and the first type
              ' match wins.
              Dim importList As ImportCollection = repository._fileRegistry(member.ContainingItem).Imports
              For Each entry As ImportEntry In importList
                Dim importedId As String = (entry.Value & "." & id)
                found = FindTypeByName(importedId, repository)
                If found IsNot Nothing Then
                  notFound = False
                  Exit For
                End If
              Next
            End If
          Else
            Try
              ' A qualified name is retried relative to the member's namespace: "Sub.Type" in "My"
              ' becomes "My.Sub.Type".
              found = repository.AllItems((member.NamespaceName & "." & id))
              If (found IsNot Nothing) Then
                notFound = False
              End If
            Catch namespaceEx As Exception
            End Try
          End If
        Else
          ' A leading dot is joined directly to the parent id, so ".Add" under "My.Type" becomes
          ' "My.Type.Add".
          id = (member.ParentCrefId & id)
          Try
            found = repository.AllItems(id)
            notFound = False
          Catch parentEx As Exception
            notFound = True
          End Try
        End If
        If notFound Then
          ' The tables below are searched only by parameterless ids, so an id with a parameter
          ' list ends the search.
          If (InStr(id, "(", CompareMethod.Binary) <> 0) Then
            Return Nothing
          End If
          ' The last fallback covers only methods and properties; N, T, F and E prefixes end here
          ' without a result.
          Select Case prefix
            Case "", "Overload:", "O:"
              found = FindMethod(id, repository)
              If (found Is Nothing) Then
                found = FindProperty(id, repository)
              End If
              If (found IsNot Nothing) Then
                notFound = False
              End If
            Case "M:"
              found = FindMethod(id, repository)
              If (found IsNot Nothing) Then
                notFound = False
              End If
            Case "P:"
              found = FindProperty(id, repository)
              If (found IsNot Nothing) Then
                notFound = False
              End If
          End Select
        End If
        If Not notFound Then
          ' A member found under a different kind than the one written is still returned, but the
          ' mismatch is logged against the member.
          If ((prefix.Length <> 0) AndAlso (((((prefix <> "Overload:") AndAlso (prefix <> "O:")) AndAlso (found IsNot Nothing)) AndAlso (found.CrefPrefix <> prefix)))) Then
            Dim logger As Logging.CompositeLogSink = HelpSettings.Logger
            Dim parts() As String = New String() {"Incorrect link type '", prefix, "' in '", cref, "' specified in '", member.UniqueCrefId, "' member. ", found.CrefPrefix, " was found instead."}
            logger.WriteProfile(String.Concat(parts), member)
          End If
          Return found
        End If
        Return Nothing
      End Try
    Catch ex As Exception
    End Try
    Return found
  End Function

  Private Shared Function IsQualifiedName(ByVal id As String) As Boolean
    ' Only the part before any parameter list counts, so "Add(System.Int32)" is unqualified and
    ' "List.Add" is qualified.
    Dim index As Integer = id.IndexOf("("c)
    If (index >= 0) Then
      id = id.Substring(0, index)
    End If
    index = id.IndexOf("."c)
    Return (index >= 0)
  End Function

  Friend Shared Function ConvertVbGenericSyntax(ByVal name As String, ByVal convert As Boolean) As String
    Dim result As String = name
    If convert Then
      ' "List(Of T)" becomes "List<T>"; every ")" in the name is replaced, not only the one
      ' closing "(Of".
      result = result.Replace("(Of ", "<")
      result = result.Replace(")", ">")
    End If
    Return result
  End Function

  Friend Shared Function NormalizeElementName(ByVal name As String, ByVal isVisualBasic As Boolean) As String
    If isVisualBasic Then
      ' Passes True to the metadata-name helpers, while NormalizeElementNameRaw passes False for
      ' the same name.
      Return TypeReference.ToMetadataName(name, True)
    End If
    Return CodeTypeRefInfo.ToMetadataName2(name, True)
  End Function

  Friend Shared Function NormalizeElementNameRaw(ByVal name As String, ByVal isVisualBasic As Boolean) As String
    If isVisualBasic Then
      Return TypeReference.ToMetadataName(name, False)
    End If
    Return CodeTypeRefInfo.ToMetadataName2(name, False)
  End Function

  Friend Shared Function GetElementCrefName(ByVal element As EnvDTE.CodeElement) As String
    ' The VB helper is chosen only when the element's language equals the VB code-model constant.
    Return NormalizeElementName(element.FullName, element.Language.Equals(EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB))
  End Function

  Friend Shared Function FindCrefByKey(ByVal key As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository.AllItems.GetByParameterlessId(key)
  End Function

  Private Shared Function FindModule(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository._modules.GetByParameterlessId(name)
  End Function

  Private Shared Function FindStructure(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository._structures.GetByParameterlessId(name)
  End Function

  Private Shared Function FindInterface(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository._interfaces.GetByParameterlessId(name)
  End Function

  Private Shared Function FindEnumeration(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository._enumerations.GetByParameterlessId(name)
  End Function

  Private Shared Function FindTypeByName(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    ' Tables are tried in the order module, interface, structure, enumeration, and the first hit
    ' wins.
    Dim found As CodeMember2 = FindModule(name, repository)
    If (found Is Nothing) Then
      found = FindInterface(name, repository)
      If (found Is Nothing) Then
        found = FindStructure(name, repository)
        If (found Is Nothing) Then
          found = FindEnumeration(name, repository)
        End If
      End If
    End If
    Return found
  End Function

  Private Shared Function FindMethod(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    Return repository._methods.GetByParameterlessId(name)
  End Function

  Private Shared Function FindProperty(ByVal name As String, ByVal repository As CommentRepository) As CodeMember2
    ' Regular properties are searched before attached properties.
    Dim found As CodeMember2 = repository._properties.GetByParameterlessId(name)
    If (found Is Nothing) Then
      found = repository._attachedProperties.GetByParameterlessId(name)
    End If
    Return found
  End Function

End Class
