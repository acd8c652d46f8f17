' Reads the code member at the editor caret and fills a MemberInfo for the comment editor with its
' kind, one-line declaration, cref identifiers, default comment and the parsed sections of its
' documentation comment. ReadInfo drives the flow. GetCurrentMember locates and caches the member,
' and the default comment is built. Then either that default or the existing comment, with its
' prefixes stripped, is handed to GetMemberInfoFromSource. That method picks an HTML-style or XML
' reader from the comment format, pulls each section out, and passes the text through
' ReplaceAutoInsertEolMarkers to normalize line breaks according to the preferences. The member
' stays cached after the first read, so later calls on the same instance reuse it.
Imports System.Text

Imports Zalnolor.CommentEditor
Imports Zalnolor.VSdocman.Settings

''' <summary>Implements reader of current member in the source code.</summary>
Friend Class CommentReader
    Inherits Zalnolor.CommentEditor.MemberInfoReader

    ''' <summary>
    ''' Only stores the DTE and the two settings objects; nothing is read from the editor until
    ''' ReadInfo runs.
    ''' </summary>
    Public Sub New(dte As EnvDTE.DTE, projectProfile As Settings.ProjectProfile, _
                    preferences As Settings.Preferences)
        Me.DteObject = dte
        m_projectProfile = projectProfile
        m_preferences = preferences
    End Sub

    Public Overrides Sub ReadInfo()
        ' A member cached by an earlier call is reused; otherwise it is looked up at the caret.
        ' With no member at the caret, MemberInfo is left as it was.
        m_member = GetCurrentMember()

        If m_member Is Nothing Then
            Return
        End If


        ' A fresh MemberInfo replaces any earlier one, so values from a previous read do not carry
        ' over into this one.
        Me.MemberInfo = New Zalnolor.CommentEditor.MemberInfo
        Me.MemberInfo.MemberType = MemberInfo.TypeString2memberType(m_member.SymbolKind)
        Me.MemberInfo.Name = m_member.Name

        ' Only functions, events and delegates get IsFunctionWithReturnValue set. Each cast throws
        ' if the member is not of the expected subtype, and the empty Catch then leaves the flag
        ' at its default.
        Select Case Me.MemberInfo.MemberType
            Case MemberInfo.MemTypes.mtFunction
                Try
                    Me.MemberInfo.IsFunctionWithReturnValue = Not (CType(m_member, VSdocman.MethodMember).ReturnsVoid)
                Catch
                End Try

            Case MemberInfo.MemTypes.mtEvent
                Try
                    ' An event counts as returning a value when its member is not a subprocedure.
                    Me.MemberInfo.IsFunctionWithReturnValue = Not (CType(m_member, VSdocman.MethodDocumentation).IsSubprocedure)
                Catch
                End Try
            Case MemberInfo.MemTypes.mtDelegate
                Try
                    Me.MemberInfo.IsFunctionWithReturnValue = Not (CType(m_member, DelegateMember).ReturnsVoid)
                Catch
                End Try
        End Select

        ' Visual Basic declarations are passed through WrapVbSignature; other languages keep the
        ' one-line declaration unchanged.
        If m_member.IsVisualBasic Then
            Me.MemberInfo.Declaration = CodeMember2.WrapVbSignature(m_member.GetOneLineDeclaration())
        Else
            Me.MemberInfo.Declaration = m_member.GetOneLineDeclaration()
        End If
        Me.MemberInfo.CrefPrefix = m_member.CrefPrefix
        Me.MemberInfo.UniqueCrefId = m_member.UniqueCrefId
        Me.MemberInfo.SourceFilePath = m_member.FileNames

        ' The repository is disabled only for the BuildCommentLines call and is switched back on
        ' before the existing comment is parsed and before the readers in GetMemberInfoFromSource
        ' receive it.
        m_member.Repository.IsEnabled = False

        Me.MemberInfo.DefaultComment = Zalnolor.VSdocman.ListMemberConverter.ToStringCollection(m_member.BuildCommentLines(False))

        m_member.Repository.IsEnabled = True

        ' ParseExistingComment runs on every read, but its lines are used only when HasComment
        ' reports an existing comment.
        Dim manualComment As LineList = m_member.ParseExistingComment()

        Me.MemberInfo.HadComment = m_member.HasComment
        If Not Me.MemberInfo.HadComment Then
            'The member has no comment, so the default comment will be used
            m_commentFromSource = ListMemberConverter.ToStringList(Me.MemberInfo.DefaultComment)
        Else
            'Comment was loaded from the source
            manualComment = Zalnolor.VSdocman.CommentBlockReader.StripCommentPrefixes(manualComment, m_member.XmlCommentLinePrefix, m_member.CommentFormat)
            ' The stripped lines, without the per-line comment prefix, are what the tag readers
            ' later parse.
            m_commentFromSource = manualComment
        End If

        ' Both branches end here, so a member without a comment gets its editor fields from the
        ' generated default text.
        GetMemberInfoFromSource(m_commentFromSource, m_member.CommentFormat)
    End Sub

    ''' <summary> Gets member from current cursor pos. Returns the already
    '''           read member if there is one.
    ''' </summary>
    Friend Function GetCurrentMember() As CodeMember2
        ' A cached member takes priority over the caret position, so moving the caret after a
        ' successful read does not change which member is returned.
        If m_member IsNot Nothing Then
            Return m_member
        End If

        Dim sel As EnvDTE.TextSelection = _
            CType(DteObject.ActiveDocument.Selection, EnvDTE.TextSelection)
        ' The edit point is taken from the active end of the selection, which is where the caret
        ' sits.
        Dim ep As EnvDTE.EditPoint = sel.ActivePoint.CreateEditPoint

        m_member = Nothing
        ' A Nothing result, meaning the caret is outside any member, is not treated as cached, so
        ' the next call searches again.
        m_member = CodeMember2.FindMemberAtPoint(ep)

        Return m_member
    End Function

    ''' <summary> Fills the MemberInfo class with comment info.
    ''' </summary>
    Private Sub GetMemberInfoFromSource(manualComments As LineList, commentLang As OutputFormat)
        ' indentMode on the shared project profile is forced to 0 while parsing and restored on
        ' both the success path and in the Catch, so it comes back unchanged even when a reader
        ' call throws.
        Dim if_OrigIndent As Integer
        if_OrigIndent = m_projectProfile.indentMode

        m_projectProfile.indentMode = 0

        Try
            Dim reader As IProjectDocumentation

            ' The Html comment format uses CommentTagReader; every other format uses
            ' XmlCommentReader. Both are given the member's repository.
            If commentLang = OutputFormat.Html Then
                reader = New CommentTagReader(m_projectProfile, m_preferences, m_member.Repository)
            Else
                reader = New XmlCommentReader(m_projectProfile, m_preferences, m_member.Repository)
            End If
            reader.IsEnabled = True
            reader.Member = m_member
            reader.CommentLines = manualComments

            Me.MemberInfo.Summary = reader.GetSummary()
            ' A single trailing CR is trimmed before the EOL markers are replaced, e.g. "Text" &
            ' vbCr becomes "Text".
            If Me.MemberInfo.Summary.EndsWith(vbCr) Then
                Me.MemberInfo.Summary = Left(Me.MemberInfo.Summary, Len(Me.MemberInfo.Summary) - 1)
            End If

            Me.MemberInfo.Summary = ReplaceAutoInsertEolMarkers(Me.MemberInfo.Summary)

            Me.MemberInfo.Remarks = ReplaceAutoInsertEolMarkers(reader.GetRemarks())
            Me.MemberInfo.Example = ReplaceAutoInsertEolMarkers(reader.GetExample())
            Me.MemberInfo.Version = ReplaceAutoInsertEolMarkers(reader.GetVersion())
            Me.MemberInfo.Author = ReplaceAutoInsertEolMarkers(reader.GetAuthor())
            Me.MemberInfo.Revision = ReplaceAutoInsertEolMarkers(reader.GetRevision())

            Dim i_UsrTags As EntryCollection
            i_UsrTags = reader.GetUserTags()
            ' The array is sized from the tag count, and the collection is indexed from 1, so tag
            ' i lands in slot i - 1. For example, 3 tags fill slots 0 to 2, and 0 tags give an
            ' empty array.
            Me.MemberInfo.UserTagValues = New String(i_UsrTags.Count - 1) {}
            For i As Integer = 1 To i_UsrTags.Count
                Dim usrTag As String = ReplaceAutoInsertEolMarkers(i_UsrTags(i).Qualifier)
                Me.MemberInfo.UserTagValues(i - 1) = usrTag
            Next

            Me.MemberInfo.See = ListMemberConverter.ToListMemberItemCollection(reader.GetSeeAlso())
            ' See, exception and permission items get DontAutoGenerateLabelIfEmpty set; type
            ' parameters and parameters are not flagged.
            For Each itm As ListMemberItem In Me.MemberInfo.See
                itm.DontAutoGenerateLabelIfEmpty = True
            Next
            Me.MemberInfo.See = ReplaceAutoInsertEolMarkers(Me.MemberInfo.See)

            Me.MemberInfo.Exceptions = ListMemberConverter.ToListMemberItemCollection(reader.GetExceptions())
            For Each itm As ListMemberItem In Me.MemberInfo.Exceptions
                itm.DontAutoGenerateLabelIfEmpty = True
            Next
            Me.MemberInfo.Exceptions = ReplaceAutoInsertEolMarkers(Me.MemberInfo.Exceptions)

            Me.MemberInfo.Permissions = ListMemberConverter.ToListMemberItemCollection(reader.GetPermissions())
            For Each itm As ListMemberItem In Me.MemberInfo.Permissions
                itm.DontAutoGenerateLabelIfEmpty = True
            Next
            Me.MemberInfo.Permissions = ReplaceAutoInsertEolMarkers(Me.MemberInfo.Permissions)

            Me.MemberInfo.TypeParams = ReplaceAutoInsertEolMarkers(ListMemberConverter.ToListMemberItemCollection(reader.GetTypeParams()))
            Me.MemberInfo.Params = ReplaceAutoInsertEolMarkers(ListMemberConverter.ToListMemberItemCollection(reader.GetParams()))

            Dim i_SettingsCol As List(Of EntryCollection)
            ' The first three lists are taken by index in order and any further ones are ignored.
            ' Fewer than three makes the indexing throw, which ends in the Catch with only the
            ' fields set so far filled.
            i_SettingsCol = reader.GetSettingsLists()
            Me.MemberInfo.Settings = New ListMemberItemCollectionCollection()
            Me.MemberInfo.Settings.Add(ReplaceAutoInsertEolMarkers(ListMemberConverter.ToListMemberItemCollection(i_SettingsCol(0))), Nothing, Nothing, Nothing)
            Me.MemberInfo.Settings.Add(ReplaceAutoInsertEolMarkers(ListMemberConverter.ToListMemberItemCollection(i_SettingsCol(1))), Nothing, Nothing, Nothing)
            Me.MemberInfo.Settings.Add(ReplaceAutoInsertEolMarkers(ListMemberConverter.ToListMemberItemCollection(i_SettingsCol(2))), Nothing, Nothing, Nothing)


            Me.MemberInfo.Returns = ReplaceAutoInsertEolMarkers(reader.GetReturns())

            Dim i_returnsTagCondComment As String
            i_returnsTagCondComment = reader.GetValue()
            ' A non-empty value tag overrides the returns text; an empty one keeps the result of
            ' GetReturns.
            If i_returnsTagCondComment.Length = 0 Then
            Else
                Me.MemberInfo.Returns = ReplaceAutoInsertEolMarkers(i_returnsTagCondComment)
            End If

            Me.MemberInfo.Includesource = ReplaceAutoInsertEolMarkers(reader.GetIncludeSource())
            Me.MemberInfo.Compilewhen = ReplaceAutoInsertEolMarkers(reader.GetCompileWhen())

            Me.MemberInfo.Includes = reader.GetIncludes()

            Dim i_TSBase As GenerationOptions
            ' The thread-safety flags are copied field by field; only the custom text goes through
            ' EOL replacement.
            i_TSBase = reader.GetThreadSafety()
            Me.MemberInfo.ThreadSafety.IsDefined = i_TSBase.IsDefined
            Me.MemberInfo.ThreadSafety.Static = i_TSBase.IsStatic
            Me.MemberInfo.ThreadSafety.Instance = i_TSBase.IsInstance
            Me.MemberInfo.ThreadSafety.CustomText = ReplaceAutoInsertEolMarkers(i_TSBase.CustomText)

            Me.MemberInfo.UnknownTopLevelTags = ReplaceAutoInsertEolMarkers(reader.GetUnknownTopLevelTags())
            m_projectProfile.indentMode = if_OrigIndent
        Catch
            m_projectProfile.indentMode = if_OrigIndent
        End Try
    End Sub

    ''' <summary> Replaces the auto inserting of EOL mark to new line.
    ''' </summary>
    Private Function ReplaceAutoInsertEolMarkers(text As String) As String
        Dim sb As New StringBuilder(text)
        ' The order of replacement matters. The marker followed by a CR is replaced first, so the
        ' pair yields one newline instead of two. Lone markers then become LF, leftover CRs become
        ' spaces, and each LF becomes CRLF. Example: "a$EOL$" & vbCr & "b" & vbCr & "c" becomes
        ' "a" & vbCrLf & "b c".
        If m_preferences.autoInsertEol <> 0 Then
            sb.Replace("$EOL$" & vbCr, vbLf)
            sb.Replace("$EOL$", vbLf)
            'replace all remaining CR with space
            sb.Replace(vbCr, " ")
            sb.Replace(vbLf, vbCrLf)
        Else
            'replace all CR (not followed by LF) to CrLf
            sb.Replace(vbCr, vbCrLf)
        End If
        Return sb.ToString
    End Function

    ''' <summary> Replaces the auto inserting of EOL mark to new line
    '''           in the label of the list items.</summary>
    Private Function ReplaceAutoInsertEolMarkers( _
        items As ListMemberItemCollection) As ListMemberItemCollection

        ' Labels are rewritten in place, indexing from 1 to Count, and the same collection is
        ' returned so callers can assign it straight back.
        Dim max As Integer = items.Count
        For i As Integer = 1 To max Step 1
            Dim item As ListMemberItem
            item = items.Item(i)
            Dim sLabel As String = item.Label
            item.Label = ReplaceAutoInsertEolMarkers(sLabel)
        Next

        Return items

    End Function

    ''' <summary>
    ''' Set by the constructor; GetCurrentMember reads the active document's selection through it.
    ''' </summary>
    Friend Property DteObject() As EnvDTE.DTE

    ''' <summary>Keeps last settings.</summary>
    Private m_projectProfile As Settings.ProjectProfile

    ''' <summary>Keeps last settings.</summary>
    Private m_preferences As Settings.Preferences

    ''' <summary>Keeps last read member.</summary>
    Private m_member As CodeMember2

    ''' <summary>Keeps last comment from source.</summary>
    Private m_commentFromSource As LineList

End Class
