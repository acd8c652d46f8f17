''' <summary>
''' Builds a CommentEditor.MemberInfo from a Topic2 so the comment editor can show a topic's comment
''' split into sections. ReadInfo fills in the identity fields and chooses which lines to parse: the
''' topic's own comment, or a default empty summary block. ReadCommentSectionsHelper then runs a
''' comment reader over those lines and copies each section into MemberInfo. Text sections go
''' through ParseNewlineValues, which rewrites line breaks according to preferences.autoInsertEol,
''' and list sections go through ParseListMemberItemCollection. The shared projectProfile has its
''' indentMode set to zero while parsing and restored afterwards.
''' </summary>
Friend Class TopicMemberInfoReader
   Inherits Zalnolor.CommentEditor.MemberInfoReader

   ''' <summary>
   ''' Lines that ReadInfo last passed to the parser: the topic's comment when it has lines,
   ''' otherwise a list built from the default comment.
   ''' </summary>
   Private mComment As LineList
   Private projectProfile As Settings.ProjectProfile
   Private preferences As Settings.Preferences
   Private mTopic As Topic2
   ''' <summary>
   ''' Set only in the constructor and handed to whichever comment reader ReadCommentSectionsHelper
   ''' creates.
   ''' </summary>
   Private ReadOnly mRepository As CommentRepository

   '-----------------------------------------------------------------------
   Friend ReadOnly Property Repository() As CommentRepository
      '-----------------------------------------------------------------------
      ' Get the repository
      '-----------------------------------------------------------------------
      Get
         Return mRepository
      End Get
   End Property

   '-----------------------------------------------------------------------
   Friend Sub New(ByVal topic As Topic2, _
                  ByVal projectProfile As Settings.ProjectProfile, _
                  ByVal preferences As Settings.Preferences, _
                  ByVal repository As CommentRepository)
      '-----------------------------------------------------------------------
      ' Create an instance preset by topic for targeted analysis.
      '-----------------------------------------------------------------------

      Me.mTopic = topic
      Me.projectProfile = projectProfile
      Me.preferences = preferences
      Me.mRepository = repository

   End Sub

   '-----------------------------------------------------------------------
   Public Overrides Sub ReadInfo()
      '-----------------------------------------------------------------------
      ' Collects information about the current topic.
      ' Called whenever user invokes comment editor for a declaration 
      ' and by the reload button in comment editor.
      '-----------------------------------------------------------------------

      If mTopic Is Nothing Then
         ' With no topic, MemberInfo is not replaced, so callers keep whatever it held before.
         Return
      End If

      MemberInfo = New CommentEditor.MemberInfo()
      MemberInfo.MemberType = CommentEditor.MemberInfo.MemTypes.TopicComment
      MemberInfo.Name = mTopic.Title
      ' A topic has no code declaration or cref prefix, so these stay empty and the topic Id
      ' serves as the unique cref id.
      MemberInfo.Declaration = ""
      MemberInfo.CrefPrefix = ""
      MemberInfo.UniqueCrefId = mTopic.Id

      Dim p As EnvDTE.Project = projectProfile.Project
      If Not p Is Nothing Then
         ' The project's full path stands in as the source file path; it becomes an empty string
         ' when the profile has no project.
         MemberInfo.SourceFilePath = p.FullName
      Else
         MemberInfo.SourceFilePath = ""
      End If

      ' Default comment.
      MemberInfo.DefaultComment = ListMemberConverter.ToStringCollection(New LineList)
      ' The default comment is an empty summary element pair. It is also what gets parsed when the
      ' topic has no comment lines.
      MemberInfo.DefaultComment.Add("<summary>")
      MemberInfo.DefaultComment.Add("</summary>")

      If mTopic.Comment.Count > 0 Then
         ' The topic has a comment.
         MemberInfo.HadComment = True
         ' HadComment lets the editor tell a real topic comment apart from the generated default.
         mComment = mTopic.Comment
      Else
         ' The default is all that is available.
         MemberInfo.HadComment = False
         mComment = ListMemberConverter.ToStringList(MemberInfo.DefaultComment)

      End If

      ' Perform the actual conversion.
      ReadCommentSectionsHelper(mComment, OutputFormat.Chm)

   End Sub

   '-----------------------------------------------------------------------
   Private Sub ReadCommentSectionsHelper(ByVal comment As LineList, ByVal commentStyle As OutputFormat)
      '-----------------------------------------------------------------------
      ' Parse into sections.
      '-----------------------------------------------------------------------

      ' Support state variables.
      Dim savedIndentMode As Integer = projectProfile.indentMode
      ' Indentation is switched off while the reader extracts sections. The saved mode is put back
      ' both on success and in the Catch, so an exception cannot leave the profile changed.
      ' Exceptions are swallowed, though, so MemberInfo may be only partly filled.
      projectProfile.indentMode = 0

      Try

         '--- Get a comment maker to assist us.
         Dim xmlConvert As IProjectDocumentation
         ' ReadInfo always passes OutputFormat.Chm, so calls from this class always use
         ' XmlCommentReader. CommentTagReader is used only for Html.
         If commentStyle = OutputFormat.Html Then
            xmlConvert = New CommentTagReader(projectProfile, preferences, Repository)
         Else
            xmlConvert = New XmlCommentReader(projectProfile, preferences, Repository)
         End If
         xmlConvert.IsEnabled = True
         ' A topic has no code element, so the reader works from CommentLines alone.
         xmlConvert.Member = Nothing
         xmlConvert.CommentLines = comment

         '--- Select the sections one at a time.

         MemberInfo.Summary = xmlConvert.GetSummary()
         ' A single trailing carriage return is dropped before newline conversion, so it does not
         ' become a trailing break. For example, "Intro" followed by CR becomes "Intro".
         If MemberInfo.Summary.EndsWith(vbCr) Then
            MemberInfo.Summary = Left(MemberInfo.Summary, Len(MemberInfo.Summary) - 1)
         End If
         MemberInfo.Summary = ParseNewlineValues(MemberInfo.Summary)

         MemberInfo.Remarks = ParseNewlineValues(xmlConvert.GetRemarks())
         MemberInfo.Example = ParseNewlineValues(xmlConvert.GetExample())
         MemberInfo.Version = ParseNewlineValues(xmlConvert.GetVersion())
         MemberInfo.Author = ParseNewlineValues(xmlConvert.GetAuthor())
         MemberInfo.Revision = ParseNewlineValues(xmlConvert.GetRevision())

         ' UserTagValues.
         Dim userTags As EntryCollection = xmlConvert.GetUserTags()
         ' The array is sized to the tag count. With zero tags, ReDim to -1 gives an empty array
         ' and the loop does not run. The collection is read from 1 to Count and stored from index
         ' 0.
         ReDim MemberInfo.UserTagValues(userTags.Count - 1)
         For i As Integer = 1 To userTags.Count
            Dim value As String = ParseNewlineValues(userTags(i).Qualifier)
            MemberInfo.UserTagValues(i - 1) = value
         Next

         MemberInfo.See = ListMemberConverter.ToListMemberItemCollection(xmlConvert.GetSeeAlso())
         For Each mi As CommentEditor.ListMemberItem In MemberInfo.See
            ' The flag is set on each item before ParseListMemberItemCollection rewrites the
            ' labels in place. The Exceptions and Permissions lists below follow the same pattern.
            mi.DontAutoGenerateLabelIfEmpty = True
         Next
         MemberInfo.See = ParseListMemberItemCollection(MemberInfo.See)

         MemberInfo.Exceptions = ListMemberConverter.ToListMemberItemCollection(xmlConvert.GetExceptions())
         For Each mi As CommentEditor.ListMemberItem In MemberInfo.Exceptions
            mi.DontAutoGenerateLabelIfEmpty = True
         Next
         MemberInfo.Exceptions = ParseListMemberItemCollection(MemberInfo.Exceptions)

         MemberInfo.Permissions = ListMemberConverter.ToListMemberItemCollection(xmlConvert.GetPermissions())
         For Each mi As CommentEditor.ListMemberItem In MemberInfo.Permissions
            mi.DontAutoGenerateLabelIfEmpty = True
         Next
         MemberInfo.Permissions = ParseListMemberItemCollection(MemberInfo.Permissions)

         ' Topics carry no type parameters, parameters or settings, so these are always empty
         ' collections.
         MemberInfo.TypeParams = New CommentEditor.ListMemberItemCollection()
         MemberInfo.Params = New CommentEditor.ListMemberItemCollection()
         MemberInfo.Settings = New CommentEditor.ListMemberItemCollectionCollection()

         MemberInfo.Returns = ParseNewlineValues(xmlConvert.GetReturns())

         ' A non-empty value here overrides the Returns text taken from GetReturns.
         Dim valueText As String = xmlConvert.GetValue()
         If valueText.Length() <> 0 Then
            MemberInfo.Returns = ParseNewlineValues(valueText)
         End If

         MemberInfo.Includesource = ""

         MemberInfo.Compilewhen = ParseNewlineValues(xmlConvert.GetCompileWhen())

         ' Thread safety is never defined for a topic comment.
         MemberInfo.ThreadSafety.IsDefined = False

         MemberInfo.Includes = xmlConvert.GetIncludes()

         MemberInfo.UnknownTopLevelTags = ParseNewlineValues(xmlConvert.GetUnknownTopLevelTags())

         projectProfile.indentMode = savedIndentMode

      Catch
         projectProfile.indentMode = savedIndentMode
      End Try

   End Sub

   '------------------------------------------------------------------------
   Private Function ParseNewlineValues(ByVal orig As String) As String
      '------------------------------------------------------------------------
      ' Parse and return the passed string, replacing \r's and \n's w/ 
      ' user-selected breaks.
      '------------------------------------------------------------------------

      Dim work As New Text.StringBuilder(orig)

      ' Replace \r with \r\n.
      If preferences.autoInsertEol = 0 Then
         ' When autoInsertEol is zero, every CR becomes CRLF. For example, "a", CR, "b" becomes
         ' "a", CRLF, "b".
         work.Replace(vbCr, vbCrLf)
      Else
         ' Replace $EOL$\r with \n.
         work.Replace("$EOL$" & vbCr, vbLf)

         ' Replace $EOL$ with \n.
         work.Replace("$EOL$", vbLf)

         ' Replace any other \r with " ".
         work.Replace(vbCr, " ")

         ' Replace \n with \r\n.
         work.Replace(vbLf, vbCrLf)

      End If

      ' In the other mode, the order of replacements matters. "$EOL$" followed by CR is handled
      ' first, so the marker and its CR become one break rather than a break plus a space. For
      ' example, "a$EOL$" CR "b" CR "c" becomes "a" LF "b c", and then "a" CRLF "b c".
      Return work.ToString()

   End Function

   '------------------------------------------------------------------------
   Private Function ParseListMemberItemCollection(ByVal items As CommentEditor.ListMemberItemCollection) As CommentEditor.ListMemberItemCollection
      '------------------------------------------------------------------------
      ' Parses a collection of CommentEditor.ListMemberItems, replacing \r's and \n's w/ 
      ' user-selected breaks.
      '------------------------------------------------------------------------

      ' Go through the whole collection
      For i As Integer = 1 To items.Count
         ' The collection is indexed from 1 to Count.
         Dim lmi As CommentEditor.ListMemberItem = items(i)

         ' Get the description and replace \r, \n
         Dim value As String = lmi.Label
         value = ParseNewlineValues(value)
         ' The label is written back into the same item, so the collection returned is the one
         ' passed in, with its labels changed.
         lmi.Label = value

      Next

      ' Return the result collection.
      Return items

   End Function

End Class
