' Turns a member's documentation comment lines into one processed XML string and answers queries
' for each documentation tag from that string. The lines are wrapped in a root element and then
' processed in one of two modes chosen by IsEnabled. When it is true, only the include-macros XSLT
' is applied. When it is false, includes are resolved, the macro XSLT runs, diagrams and links are
' expanded, and the result is cached on the member. Callers set Member and CommentLines first.
' Each Get method then opens a fresh reader over the cached XmlComment, scans forward for its tags
' and returns empty values on any failure.
Imports EnvDTE
Imports Zalnolor.CommentEditor
Imports Zalnolor.VSdocman.Settings
Imports System.Text
Imports System.Xml
Imports System.Xml.Xsl

''' <summary>
''' Implements IProjectDocumentation by reading tags from the processed comment text; the only
''' per-comment state is the comment lines, the member and the cached processed string.
''' </summary>
Friend Class XmlCommentReader
    Implements IProjectDocumentation

    ''' <summary>
    ''' Selects the processing mode used by XmlComment. Changing it does not clear the cached
    ''' string; only assigning CommentLines does, so set it before the first Get call for a comment.
    ''' </summary>
    Public Property IsEnabled() As Boolean Implements IProjectDocumentation.IsEnabled
        Get
            Return _isEnabled
        End Get
        Set(ByVal value As Boolean)
            _isEnabled = value
        End Set
    End Property
    ''' <summary>
    ''' Passed to every DocReference built here; its TextConverter is captured once by the
    ''' constructor.
    ''' </summary>
    Friend ReadOnly Property Repository() As CommentRepository
        Get
            Return _repository
        End Get
    End Property

    '**************************************************************************
    ' Member Variables
    '**************************************************************************

#Region " Member Variables "

    ''' <summary>
    ''' Shared by all instances and compiled on first use. A failed load leaves it Nothing, and the
    ''' next access tries again.
    ''' </summary>
    Private Shared _macroTransform As XslCompiledTransform = Nothing
    Private Shared _includeTransform As XslCompiledTransform = Nothing

    ''' <summary>
    ''' Raw comment lines. When Nothing, XmlComment yields an empty string and every Get method
    ''' returns its empty value.
    ''' </summary>
    Private _commentLines As LineList
    ''' <summary>
    ''' Member whose comment is read. It supplies the cache slot, log context, include path,
    ''' declared parameters and type parameters.
    ''' </summary>
    Private _member As CodeMember2
    ''' <summary>
    ''' Source of the user-defined tags used by GetUserTags and IsKnownTag.
    ''' </summary>
    Private _preferences As Preferences
    ''' <summary>
    ''' Supplies the project, the output path for diagram images and the allowMacrosInComments
    ''' switch.
    ''' </summary>
    Private _projectProfile As ProjectProfile

    Private ReadOnly _repository As CommentRepository
    Private ReadOnly _textConverter As ITextConverter

    ''' <summary>
    ''' False by default, so a new reader applies the full include, macro, diagram and link
    ''' processing.
    ''' </summary>
    Private _isEnabled As Boolean = False
    ''' <summary>
    ''' Cache of the processed comment; Nothing means it has not been built since CommentLines was
    ''' last assigned.
    ''' </summary>
    Private _xmlComment As String = Nothing

#End Region

    '**************************************************************************
    ' Properties
    '**************************************************************************

#Region " Properties "

    Private ReadOnly Property TextConverter() As ITextConverter
        Get
            Return _textConverter
        End Get
    End Property

    Private ReadOnly Property ProjectSettings() As ProjectProfile
        Get
            Return _projectProfile
        End Get
    End Property

    ''' <summary>
    ''' Lazily compiles the stylesheet that turns XML comment tags into internal macros. Load errors
    ''' are swallowed. In that case the property returns Nothing, the Transform call in XmlComment
    ''' then throws, and the catch there keeps the comment at its include-resolved stage.
    ''' </summary>
    Private ReadOnly Property MacroTransform() As XslCompiledTransform
        Get

            If _macroTransform Is Nothing Then
                Try
                    Dim x As New XslCompiledTransform
                    ' The stylesheet is loaded by resource name from the assembly's embedded
                    ' resources.
                    Dim st As System.IO.Stream = EmbeddedResources.OpenResource("xml2macro.xslt")
                    Dim xmlRdr As New XmlTextReader(st)
                    x.Load(xmlRdr)
                    ' XslCompiledTransform.Load reads the whole stylesheet, so the reader and
                    ' stream can be closed right after it.
                    xmlRdr.Close()
                    st.Close()
                    _macroTransform = x
                Catch
                End Try
            End If
            Return _macroTransform
        End Get
    End Property

    ''' <summary>
    ''' Same lazy pattern as MacroTransform, for the stylesheet used only when IsEnabled is true.
    ''' </summary>
    Private ReadOnly Property IncludeMacrosTransform() As XslCompiledTransform
        Get

            If _includeTransform Is Nothing Then
                Try
                    Dim x As New XslCompiledTransform
                    Dim st As System.IO.Stream = EmbeddedResources.OpenResource("VSdocman_xml_comment_IncludeMacros.xslt")
                    Dim xmlRdr As New XmlTextReader(st)
                    x.Load(xmlRdr)
                    xmlRdr.Close()
                    st.Close()
                    _includeTransform = x
                Catch
                End Try
            End If
            Return _includeTransform
        End Get
    End Property

    ''' <summary>
    ''' Builds the processed comment once and returns the cached copy on later calls, until
    ''' CommentLines is assigned again.
    ''' </summary>
    Private ReadOnly Property XmlComment() As String
        Get

            If Me._xmlComment Is Nothing Then

                ' Reuse the comment cached on the member.
                ' If IsEnabled = true, the cached comment cannot be used because it does not include extracted HTML and the CDATA is already removed.
                If Not IsEnabled AndAlso (Member IsNot Nothing AndAlso Member.PendingComment IsNot Nothing) Then
                    ' The member's pending text is returned as stored, with none of the steps
                    ' below applied again.
                    Me._xmlComment = Member.PendingComment
                    Return Me._xmlComment
                End If

                ' With no lines the property returns an empty string without caching it, so every
                ' call checks again.
                If Me._commentLines IsNot Nothing Then

                    ' The root wrapper turns several sibling tags into one well-formed document,
                    ' so the readers below see each top-level tag at depth 1.
                    Me._xmlComment = "<xml_comment xml:space=""preserve"">"
                    Me._xmlComment &= CommentLines.Join(vbCrLf)
                    Me._xmlComment &= "</xml_comment>"

                    If IsEnabled Then
                        ' If IsEnabled, the XML comment is extracted to HTML, so only expand the include macros.
                        Try
                            ' Replace "preserve" space by "default" for include macros expanding.
                            Me._xmlComment = Me._xmlComment.Replace("<xml_comment xml:space=""preserve"">", "<xml_comment xml:space=""default"">")
                            ' The text is parsed with xml:space set to default for this transform;
                            ' afterwards preserve is put back so later readers keep the author's
                            ' spacing.
                            Dim reader As XmlReader = XmlReader.Create(New IO.StringReader(Me._xmlComment))
                            Dim writer As New IO.StringWriter
                            ' The Nothing argument passes no stylesheet parameters.
                            IncludeMacrosTransform.Transform(reader, Nothing, writer)
                            writer.Flush()
                            ' The transform writes the system's line breaks; the comment keeps CR LF.
                            Me._xmlComment = writer.GetStringBuilder().ToString.Replace(Environment.NewLine, vbCrLf)
                            ' set "preserve" space again
                            Me._xmlComment = Me._xmlComment.Replace("<xml_comment xml:space=""default"">", "<xml_comment xml:space=""preserve"">")
                        Catch
                        End Try
                    End If

                    If Not IsEnabled Then
                        Try
                            ' A failure anywhere in this block is caught below, and _xmlComment
                            ' keeps whatever stage it had reached when the exception was thrown.
                            Dim includer As New DocumentIncluder
                            Dim memberFilePath As String = String.Empty
                            Try
                                ' If reading the member's file names throws, for example when
                                ' Member is Nothing, the project's path is used instead.
                                memberFilePath = Member.FileNames
                            Catch
                                memberFilePath = DteProjectHelper.GetProjectPath(_projectProfile.Project)
                            End Try
                            ' Include references are replaced before the macro transform, so
                            ' included content is transformed together with the rest of the
                            ' comment.
                            Me._xmlComment = includer.ResolveIncludes(Me._xmlComment, memberFilePath)
                            If Not _projectProfile.allowMacrosInComments Then
                                ' Doubling runs before the transform, so only the author's dollar
                                ' signs become $$ and the macro markers that the XSLT writes stay
                                ' single.
                                Me._xmlComment = Me._xmlComment.Replace("$", "$$")
                            End If
                            ' Convert the XML tags to internal macros.
                            Dim reader As XmlReader = XmlReader.Create(New IO.StringReader(Me._xmlComment))
                            Dim writer As New IO.StringWriter
                            ' The transform emits the $...$ macro markers that ExpandDiagrams and
                            ' ExpandLinks search for next.
                            MacroTransform.Transform(reader, Nothing, writer)
                            writer.Flush()
                            ' save processed comment, with CR LF line breaks as above
                            Me._xmlComment = writer.GetStringBuilder().ToString.Replace(Environment.NewLine, vbCrLf)

                            ' Diagram blocks are expanded before links, so each diagram's CDATA
                            ' output is in place when ExpandLinks scans the text for link markers.
                            Me._xmlComment = ExpandDiagrams(Me._xmlComment)

                            Me._xmlComment = ExpandLinks(Me._xmlComment)
                        Catch ex As Xml.XmlException
                            ' Only malformed XML is logged, together with the member's cref id.
                            ' Other exceptions are ignored. Either way, the text built so far is
                            ' still cached below.
                            If Member IsNot Nothing Then HelpSettings.Logger.WriteProfile("Wrong XML comment found at " & Member.UniqueCrefId & "." & vbCrLf & ex.Message, Member)
                        Catch
                        End Try
                    End If

                    ' Cache the processed comment on the member.
                    ' Don't cache it if IsEnabled = true, because the comment then contains the extracted HTML
                    ' and the CDATA sections are removed.
                    If Not IsEnabled AndAlso Member IsNot Nothing Then Member.PendingComment = Me._xmlComment
                Else

                    ' An empty result for a missing comment is never cached, neither here nor on
                    ' the member.
                    Return String.Empty
                End If
            End If

            Return Me._xmlComment
        End Get
    End Property

    ''' <summary>
    ''' Assigning new lines is the only way to discard the processed comment and force XmlComment to
    ''' rebuild it.
    ''' </summary>
    Public Property CommentLines() As LineList Implements IProjectDocumentation.CommentLines
        Get
            Return _commentLines
        End Get
        Set(ByVal value As LineList)
            _commentLines = value
            ' Without this reset, readers would keep answering from the previous comment's
            ' processed text.
            Me._xmlComment = Nothing
        End Set
    End Property

#Region " Properties - Obsolete "

    ''' <summary>
    ''' The getter reads the summary; the setter replaces the whole comment with a single line,
    ''' which also clears the cache through CommentLines.
    ''' </summary>
    Private Property SummaryText() As String
        Get
            Return Me.GetSummary
        End Get
        Set(ByVal Value As String)
            Dim clc As New LineList
            clc.Add(Value)
            Me.CommentLines = clc
        End Set
    End Property

#End Region

#End Region

    '**************************************************************************
    ' Constructors
    '**************************************************************************

#Region " Constructors "

    ''' <summary>
    ''' The repository must not be Nothing, because its TextConverter is read here and used for
    ''' every link this reader renders.
    ''' </summary>
    Public Sub New(ByVal projectProfile As ProjectProfile, ByVal preferences As Preferences, ByVal repository As CommentRepository)
        _projectProfile = projectProfile
        _preferences = preferences
        _repository = repository
        _textConverter = repository.TextConverter
    End Sub

#End Region

    '**************************************************************************
    ' Methods
    '**************************************************************************

#Region " Methods "

    ''' <summary>
    ''' Expands diagram macros.
    ''' </summary>
    ''' <param name="text">Original comment INCLUDING CDATA</param>
    ''' <returns>The comment with expanded diagrams.</returns>
    Private Function ExpandDiagrams(ByVal text As String) As String

        ' Copies the text and replaces each $DIAGRAM$...$DIAGRAM-END$ block with its expansion.
        ' For "a$DIAGRAM$Foo$DIAGRAM-END$b" the start is 1 and the end marker is at 13, so the
        ' block is characters 1 to 25 and the copy resumes at 26 with "b". A start marker with no
        ' end marker stops the scan, and the rest is copied unchanged. Any exception returns the
        ' input untouched.
        Dim original As String = text
        Try
            Dim ret As String = String.Empty
            Dim idxFrom As Integer = 0
            Dim idxStart As Integer = text.IndexOf("$DIAGRAM$")
            While idxStart <> -1
                ' The end marker is searched from the start marker, so an end marker before it is
                ' never paired with it.
                Dim idxEnd As Integer = text.IndexOf("$DIAGRAM-END$", idxStart)
                If idxEnd = -1 Then
                    idxStart = -1
                Else
                    ' The extracted block includes both markers, because ExpandDiagram strips them
                    ' by length.
                    Dim diag As String = text.Substring(idxStart, idxEnd - idxStart + "$DIAGRAM-END$".Length)
                    diag = Me.ExpandDiagram(diag)
                    ret &= text.Substring(idxFrom, idxStart - idxFrom)
                    ret &= diag
                    ' For the example, idxFrom becomes 13 + 13 = 26, just past the end marker, and
                    ' the next start marker is searched from there.
                    idxFrom = idxEnd + "$DIAGRAM-END$".Length
                    idxStart = text.IndexOf("$DIAGRAM$", idxFrom)
                End If
            End While
            ret &= text.Substring(idxFrom)
            Return ret

        Catch
            Return original
        End Try
    End Function

    ''' <summary>
    ''' The text between the markers is a path; for the 25-character block
    ''' "$DIAGRAM$Foo$DIAGRAM-END$", 25 - 9 - 13 = 3 characters give "Foo".
    ''' </summary>
    Private Function ExpandDiagram(ByVal diagramText As String) As String

        Dim externalAssembliesPaths As String = diagramText.Substring("$DIAGRAM$".Length, diagramText.Length - "$DIAGRAM$".Length - "$DIAGRAM-END$".Length)
        ' Line breaks inside the block become spaces, so a path split over comment lines stays a
        ' single string.
        externalAssembliesPaths = externalAssembliesPaths.Replace(vbCrLf, " ")
        externalAssembliesPaths = externalAssembliesPaths.Replace(ChrW(13), " ")
        externalAssembliesPaths = externalAssembliesPaths.Replace(ChrW(10), " ")
        ' The path as written is kept for log messages before it is combined with the project
        ' directory.
        Dim projectNameWithOutExtension As String = externalAssembliesPaths

        If _projectProfile.Project IsNot Nothing Then
            externalAssembliesPaths = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(DteProjectHelper.GetProjectPath(_projectProfile.Project)), externalAssembliesPaths)
        End If

        ' When Project is Nothing this dereference throws, and ExpandDiagrams then returns its
        ' whole input unchanged.
        Dim dte As DTE = _projectProfile.Project.DTE
        Dim expanded As String = Nothing
        If dte IsNot Nothing Then
            Try
                ' The diagram is built from the DTE, the combined path and the project path, then
                ' exported as a PNG into the resolved output folder.
                Dim diag As Zalnolor.ClassDiagram.ClassDiagram = Zalnolor.ClassDiagram.ClassDiagramFactory.GetClassDiagram(dte, externalAssembliesPaths, DteProjectHelper.GetProjectPath(_projectProfile.Project))
                diag.ExportAsPng(_projectProfile.ResolvedOutputPath)
                ' The expansion is one CDATA section. The HTML export sits in the $HTML-SUPPORTED$
                ' branch, and an $IMG$ reference to the PNG, named by getDiagramUniqueName,
                ' follows $ELSEIF$.
                expanded = "<![CDATA[ $DIAGRAM$" & "$IFNOTEMPTY$ $HTML-SUPPORTED$" & vbCrLf

                ' The HTML is escaped so that any ]]> it contains does not end the surrounding
                ' CDATA section early.
                expanded &= EscapeCData(diag.ExportAsHtml)
                expanded &= "$ELSEIF$"
                expanded &= "$IMG$" & Zalnolor.ClassDiagram.ClassDiagram.getDiagramUniqueName(externalAssembliesPaths) & ".png$GMI$"
                expanded &= "$END-IFNOTEMPTY$$DIAGRAM-END$ ]]>"
                ' Problems reported by the diagram are logged even when the export succeeded, and
                ' the expansion is still returned.
                If diag.ErrorText.Length > 0 Then HelpSettings.Logger.WriteEntry("Problems with " & projectNameWithOutExtension & " class diagram." & vbCrLf & diag.ErrorText, externalAssembliesPaths, Integer.MinValue, Integer.MinValue)
                diag.Dispose()

            Catch ex As Exception
                ' After an exception expanded stays Nothing. ExpandDiagrams then appends it as an
                ' empty string, so the block disappears from the comment.
                HelpSettings.Logger.WriteEntry("Problems with " & projectNameWithOutExtension & " class diagram." & vbCrLf & ex.Message, externalAssembliesPaths, Integer.MinValue, Integer.MinValue)
            End Try
        Else
            ' Without a DTE the block is returned with its markers, so the macro stays in the
            ' text.
            expanded = diagramText
        End If

        Return expanded
    End Function


    ''' <summary>
    ''' Splits each ]]&gt; across two CDATA sections: "a]]&gt;b" becomes
    ''' "a]]]]&gt;&lt;![CDATA[&gt;b", which still reads back as "a]]&gt;b".
    ''' </summary>
    Private Function EscapeCData(ByVal html As String) As String

        ' Escape the CDATA end markers inside the HTML.
        Return html.Replace("]]>", "]]]]><![CDATA[>")
    End Function


    ' Expands the $LS$...$EL$ link macros.
    Private Function ExpandLinks(ByVal text As String) As String

        ' Same scan as ExpandDiagrams, with the four-character $LS$ and $EL$ markers. For
        ' "x$LS$T:Foo$LE$Foo class$EL$y" the start is 1 and the end is 23, so the chunk is 23 - 1
        ' + 4 = 26 characters, and copying resumes at 27 with "y". Any exception returns the input
        ' unchanged.
        Dim original As String = text
        Try
            Dim ret As String = String.Empty
            Dim idxFrom As Integer = 0
            Dim idxStart As Integer = text.IndexOf("$LS$")
            While idxStart <> -1
                Dim idxEnd As Integer = text.IndexOf("$EL$", idxStart)
                If idxEnd = -1 Then
                    idxStart = -1
                Else
                    Dim chk As String = text.Substring(idxStart, idxEnd - idxStart + 4)
                    chk = Me.ExpandLink(chk)
                    ' The rendered link is entity-encoded so it stays text inside the XML string.
                    ' The readers' DecodeText then restores it after ReadInnerXml; this runs only
                    ' when IsEnabled is false, where DecodeText decodes everything.
                    chk = Me.EncodeEntities(chk)

                    ret &= text.Substring(idxFrom, idxStart - idxFrom)
                    ret &= chk
                    idxFrom = idxEnd + 4
                    idxStart = text.IndexOf("$LS$", idxFrom)
                End If
            End While

            ret &= text.Substring(idxFrom)

            Return ret

        Catch
            Return original
        End Try

    End Function

    ''' <summary>
    ''' Drops the four-character markers at both ends; for the 26-character chunk above the body is
    ''' "T:Foo$LE$Foo class", split at index 5 into the name "T:Foo" and the content "Foo class". A
    ''' chunk without $LE$ is returned as it was, and the caller still encodes it.
    ''' </summary>
    Private Function ExpandLink(ByVal linkText As String) As String

        Dim linkBody As String = linkText.Substring(4, linkText.Length - 8)
        Dim idx As Integer = linkBody.IndexOf("$LE$")
        If idx <> -1 Then
            Dim name As String = linkBody.Substring(0, idx)
            Dim content As String = linkBody.Substring(idx + 4)
            Return CreateLink(name, content)
        End If

        Return linkText

    End Function


    ''' <summary>
    ''' A name that begins with ^ keeps its whitespace, as GetSeeAlso uses that prefix for href
    ''' targets; any other name has its spaces and line breaks removed. A Y: prefix builds a topic
    ''' reference titled by the content, using the text after the prefix. Any other name becomes a
    ''' cref reference labelled by the content. The converter renders the result.
    ''' </summary>
    Private Function CreateLink(ByVal methodName As String, ByVal content As String) As String

        If methodName.Length > 0 AndAlso methodName(0) <> "^"c Then methodName = Me.RemoveWhitespace(methodName)
        Dim tr As DocReference
        If (Not methodName.StartsWith("Y:")) Then
            tr = New DocReference(Repository)
            tr.Label = content
            tr.CrefName = methodName
        Else
            tr = New DocReference(New Topic2(content, methodName.Substring(2), New LineList, False, False, _projectProfile), Repository, Member)
        End If

        Return TextConverter.ConvertItem(tr)

    End Function

    ''' <summary>
    ''' Must be set before the Get methods that use declared parameters, and before XmlComment when
    ''' the result should be cached on the member.
    ''' </summary>
    Public Property Member() As CodeMember2 Implements IProjectDocumentation.Member
        Get
            Return _member
        End Get
        Set(ByVal value As CodeMember2)
            _member = value
        End Set
    End Property

    ''' <summary>
    ''' Reads forward to the first element with this name that lies directly under the root, or at
    ''' any depth when topLevelOnly is False. It returns that element's inner XML, trimmed, with
    ''' CDATA markers removed when IsEnabled is false, and decoded. The reader is left past the
    ''' element, so every caller opens its own reader. Malformed XML or no match returns an empty
    ''' string.
    ''' </summary>
    Private Function ReadElementText(ByVal reader As XmlTextReader, ByVal elementName As String, ByVal topLevelOnly As Boolean) As String
        Try
            While reader.Read

                If reader.NodeType = XmlNodeType.Element And reader.Name = elementName Then

                    ' Take a top-level element, or a nested one when nested elements are allowed.
                    If reader.Depth = 1 OrElse (reader.Depth <> 1 And Not topLevelOnly) Then

                        Dim s As String
                        s = reader.ReadInnerXml
                        s = s.Trim
                        ' replace the encapsulating CDATA
                        If Not IsEnabled Then s = RemoveCData(s)

                        s = DecodeText(s)

                        Return s
                    End If
                End If
            End While

        Catch
        End Try

        Return String.Empty

    End Function

    ''' <summary>
    ''' Same search as ReadElementText, but the inner XML is returned raw, with no trimming, CDATA
    ''' removal or decoding, so it can be parsed again as XML.
    ''' </summary>
    Private Function ReadElementInnerXml(ByVal reader As XmlTextReader, ByVal elementName As String, ByVal topLevelOnly As Boolean) As String

        Try
            While reader.Read

                If reader.NodeType = XmlNodeType.Element And reader.Name = elementName Then

                    ' Take a top-level element, or a nested one when nested elements are allowed.
                    If reader.Depth = 1 OrElse (reader.Depth <> 1 And Not topLevelOnly) Then
                        Return reader.ReadInnerXml
                    End If
                End If
            End While

        Catch
        End Try
        Return String.Empty

    End Function

    ''' <summary>
    ''' Removes each CDATA opener and the first closer after it. For
    ''' "&lt;![CDATA[a]]]]&gt;&lt;![CDATA[&gt;b]]&gt;" the first pair leaves
    ''' "a]]&lt;![CDATA[&gt;b]]&gt;", and the second pair gives "a]]&gt;b", which undoes
    ''' EscapeCData. An opener with no closer sets idxFrom to -1 and ends the loop.
    ''' </summary>
    Private Function RemoveCData(ByVal text As String) As String
        Dim sb As New StringBuilder(text)
        Dim idxFrom As Integer = 0
        While idxFrom <> -1

            idxFrom = sb.ToString.IndexOf("<![CDATA[", idxFrom)
            If idxFrom >= 0 Then
                sb.Remove(idxFrom, "<![CDATA[".Length)
                idxFrom = sb.ToString.IndexOf("]]>", idxFrom)
                If idxFrom >= 0 Then
                    sb.Remove(idxFrom, "]]>".Length)
                End If
            End If
        End While
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Checks the current node before reading, so a reader already on a matching element returns
    ''' True without moving. It returns False at the end of input or on a parse error.
    ''' </summary>
    Private Function FindElement(ByVal reader As XmlTextReader, ByVal elementName As String) As Boolean

        Dim found As Boolean = False
        Try
            found = False
            While Not (reader.NodeType = XmlNodeType.Element And reader.Name = elementName)
                If Not reader.Read Then Return found
            End While
            found = True
        Catch
        End Try
        Return found
    End Function

    ''' <summary>
    ''' Like FindElement, but matches any of several names and returns the position of the matched
    ''' name in the array, or -1 at the end or on error.
    ''' </summary>
    Private Function FindAnyElement(ByVal reader As XmlTextReader, ByVal elementNames() As String) As Integer
        Try
            While True
                If reader.NodeType = XmlNodeType.Element Then
                    Dim res As Integer = IndexOfName(reader.Name, elementNames)
                    If res >= 0 Then Return res
                End If
                If Not reader.Read Then
                    Return -1
                End If
            End While

        Catch
        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Uses String.Equals, an ordinal and case-sensitive comparison.
    ''' </summary>
    Private Function IndexOfName(ByVal name As String, ByVal names() As String) As Integer
        Dim i As Integer
        For i = 0 To names.Length - 1
            If name.Equals(names(i)) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns to the element in case an attribute was selected, then reads its content.
    ''' ReadInnerXml leaves the reader past the element, which lets the scanning loops move on to
    ''' the next match.
    ''' </summary>
    Private Function ReadCurrentElementText(ByVal reader As XmlTextReader) As String

        reader.MoveToElement()
        Dim s As String = reader.ReadInnerXml
        s = s.Trim

        ' replace the encapsulating CDATA
        If Not IsEnabled Then
            ' Unlike RemoveCData, every opener and closer is dropped regardless of how they pair.
            s = s.Replace("<![CDATA[", String.Empty)
            s = s.Replace("]]>", String.Empty)
        End If
        s = DecodeText(s)

        Return s
    End Function

    ''' <summary>
    ''' Returns an empty string when the attribute is missing and moves the reader back to the
    ''' element, so the content can still be read afterwards.
    ''' </summary>
    Private Function ReadAttribute(ByVal reader As XmlTextReader, ByVal attributeName As String) As String
        Dim tr As String = Nothing
        Try
            tr = String.Empty
            reader.MoveToElement()
            If reader.HasAttributes Then
                If reader.MoveToAttribute(attributeName) Then
                    tr = reader.Value
                    tr = DecodeText(tr)
                End If
            End If
            reader.MoveToElement()
        Catch
        End Try
        Return tr

    End Function

    ''' <summary>
    ''' Removes only CR, LF and spaces, so "T:Foo. Bar" becomes "T:Foo.Bar".
    ''' </summary>
    Private Function RemoveWhitespace(ByVal text As String) As String

        ' Remove line breaks and spaces from the reference.
        Dim sb As StringBuilder
        Try
            sb = New StringBuilder(text)
            sb.Replace(vbCr, String.Empty)
            sb.Replace(vbLf, String.Empty)
            sb.Replace(" ", String.Empty)
            Return sb.ToString()
        Catch
            Return text
        End Try

    End Function

    ''' <summary>
    ''' Collects one reference per seealso element, at any depth. A cref has its whitespace removed.
    ''' Without a cref, an href is used with a leading ^. The element text becomes the label, and a
    ''' Y: target becomes a topic reference.
    ''' </summary>
    Public Function GetSeeAlso() As EntryCollection Implements IProjectDocumentation.GetSeeAlso
        Dim clu As New EntryCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            ' Positions the reader on the root element before FindElement, which tests the current
            ' node first.
            reader.Read()
            Dim reference As DocReference
            Dim s As String
            While Not reader.EOF

                ' <seealso cref=""/>
                If FindElement(reader, "seealso") Then

                    s = ReadAttribute(reader, "cref")
                    If s.Length > 0 Then
                        s = RemoveWhitespace(s)
                    Else
                        s = ReadAttribute(reader, "href")
                        If s.Length > 0 Then s = "^" & s
                    End If
                    Dim label As String
                    ' Reading the content also moves the reader past this element, which the loop
                    ' relies on before the next FindElement.
                    label = ReadCurrentElementText(reader)

                    If Not s.StartsWith("Y:") Then
                        reference = New DocReference(Repository)
                        If label.Length <> 0 Then reference.Label = label
                        reference.CrefName = s
                    Else
                        reference = New DocReference(New Topic2(label, s.Substring(2), New LineList, False, False, _projectProfile), Repository, Me.Member)
                    End If

                    ' An element with neither cref nor href is skipped; its content was already
                    ' read, so the loop still moves forward.
                    If Not s.Length = 0 Then
                        Try
                            clu.Add(reference)
                        Catch
                        End Try
                    End If
                Else

                    Exit While
                End If
            End While
        Catch
        End Try

        Return clu

    End Function

    ''' <summary>
    ''' Collects one cref reference per exception element, labelled with the element text; an
    ''' element without a cref is skipped.
    ''' </summary>
    Public Function GetExceptions() As EntryCollection Implements IProjectDocumentation.GetExceptions
        Dim clu As New EntryCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            Dim tm As DocReference
            Dim s, label As String
            While Not reader.EOF

                ' <exception cref=""/>
                If FindElement(reader, "exception") Then

                    tm = New DocReference(Repository)
                    s = ReadAttribute(reader, "cref")
                    label = ReadCurrentElementText(reader)

                    If Not label.Length = 0 Then tm.Label = label
                    ' Continue is safe because ReadCurrentElementText has already moved past this
                    ' element.
                    If s.Length = 0 Then Continue While

                    tm.CrefName = RemoveWhitespace(s)

                    Try
                        clu.Add(tm)
                    Catch
                    End Try
                Else
                    Exit While
                End If
            End While
        Catch
        End Try

        Return clu

    End Function

    ''' <summary>
    ''' Same pattern as GetExceptions, for permission elements.
    ''' </summary>
    Public Function GetPermissions() As EntryCollection Implements IProjectDocumentation.GetPermissions
        Dim clu As New EntryCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            While Not reader.EOF

                ' <permission cref=""/>
                If FindElement(reader, "permission") Then

                    Dim tm As New DocReference(Repository)
                    Dim s As String
                    s = ReadAttribute(reader, "cref")

                    Dim label As String
                    label = ReadCurrentElementText(reader)
                    If Not label.Length = 0 Then tm.Label = label
                    If s.Length = 0 Then Continue While
                    tm.CrefName = RemoveWhitespace(s)

                    Try
                        clu.Add(tm)
                    Catch
                    End Try

                Else
                    Exit While
                End If
            End While
        Catch
        End Try
        Return clu
    End Function

    ''' <summary>
    ''' Collects the file and path attributes of each include element; the element text is not
    ''' stored.
    ''' </summary>
    Public Function GetIncludes() As IncludeInfoCollection Implements IProjectDocumentation.GetIncludes
        Dim clu As New IncludeInfoCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            Dim cl As IncludeInfo
            Dim s As String
            While Not reader.EOF

                ' <include file="" path="">
                If FindElement(reader, "include") Then

                    cl = New IncludeInfo
                    s = ReadAttribute(reader, "file")
                    cl.File = s

                    s = ReadAttribute(reader, "path")
                    cl.Path = s

                    ' The text is read only to move the reader past this element. Otherwise
                    ' FindElement would find the same element again and the loop would never end.
                    s = ReadCurrentElementText(reader)

                    Try
                        clu.Add(cl, Nothing, Nothing, Nothing)
                    Catch
                    End Try
                Else

                    Exit While
                End If
            End While
        Catch
        End Try

        Return clu
    End Function

    ''' <summary>
    ''' Only a top-level example is taken, so an example inside overloads, at depth 2, is left to
    ''' GetOverloadsExample.
    ''' </summary>
    Public Function GetExample() As String Implements IProjectDocumentation.GetExample
        Dim example As String = String.Empty
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            example = ReadElementText(reader, "example", True)

        Catch
        End Try
        Return example


    End Function

    ''' <summary>
    ''' Re-parses the content of the top-level overloads element under a new root, so its children
    ''' sit at depth 1. For
    ''' "&lt;overloads&gt;&lt;summary&gt;s&lt;/summary&gt;&lt;example&gt;e&lt;/example&gt;&lt;/overloads&gt;"
    ''' the result is "e". Without an overloads element the result is empty.
    ''' </summary>
    Public Function GetOverloadsExample() As String Implements IProjectDocumentation.GetOverloadsExample
        Dim example As String = String.Empty
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All

            Dim nodeContent As String = ReadElementInnerXml(reader, "overloads", True)
            If nodeContent.Length > 0 Then
                reader.Close()
                sr.Close()
                sr = New System.IO.StringReader("<overload>" & nodeContent & "</overload>")
                reader = New XmlTextReader(sr)
                reader.WhitespaceHandling = WhitespaceHandling.All
                example = ReadElementText(reader, "example", True)
            End If
            Return example

        Catch
        End Try
        Return example

    End Function

    ''' <summary>
    ''' First collects the documented type parameters, keyed by name. It then returns one entry per
    ''' type parameter declared by Member, in declaration order, with the documented label or an
    ''' empty label. Documented names that are not declared are dropped.
    ''' </summary>
    Public Function GetTypeParams() As EntryCollection Implements IProjectDocumentation.GetTypeParams
        Dim clu As New EntryCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            Dim tm As DocReference
            Dim paramName, label As String
            While Not reader.EOF

                ' <typeparam name=""></typeparam>
                If FindElement(reader, "typeparam") Then

                    tm = New DocReference(Repository)
                    tm.UseRawText = True
                    paramName = ReadAttribute(reader, "name")

                    label = ReadCurrentElementText(reader)
                    If Not label.Length = 0 Then tm.Label = label
                    If paramName.Length = 0 Then Continue While

                    tm.ParameterName = paramName

                    Try
                        ' If adding fails, this entry is dropped and parsing goes on.
                        clu.AddWithKey(tm, tm.ParameterName)
                    Catch
                    End Try
                Else
                    Exit While
                End If
            End While

        Catch
            ' A parse failure discards all documentation, but the declared type parameters are
            ' still listed below with empty labels.
            clu = New EntryCollection
        End Try

        Dim clF As TypeParamCollection

        ' Combine the documented type parameters with those declared by the member.
        Try

            ' A Member of Nothing throws here, and the catch below returns an empty collection.
            clF = Member.GetTypeParamCollection
            If clF.Count <= 0 Then
                clu = New EntryCollection
                Return clu

            Else
                Dim result As New EntryCollection

                For Each param As ParamInfo In clF
                    Dim tm As New DocReference(Repository)
                    tm.UseRawText = True
                    tm.ParameterName = param.Name

                    Dim documentedLabel As String = String.Empty
                    Try
                        ' The lookup throws when the name was not documented, and the label stays
                        ' empty.
                        documentedLabel = clu(param.Name).Label
                    Catch
                    End Try

                    tm.Label = documentedLabel
                    tm.CrefName = tm.ParameterName
                    result.Add(tm)
                Next

                clu = result
            End If

        Catch
            clu = New EntryCollection
        End Try

        Return clu



    End Function

    ''' <summary>
    ''' Same two-pass scheme as GetTypeParams, for param elements. It also gives each entry a
    ''' Qualifier that holds the parameter's formatted type.
    ''' </summary>
    Public Function GetParams() As EntryCollection Implements IProjectDocumentation.GetParams
        Dim clu As New EntryCollection
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            While Not reader.EOF

                ' <param name=""></param>
                If FindElement(reader, "param") Then

                    Dim tm As New DocReference(Repository)
                    Dim s As String
                    s = ReadAttribute(reader, "name")

                    Dim label As String
                    label = ReadCurrentElementText(reader)
                    If Not label.Length = 0 Then tm.Label = label
                    If s.Length = 0 Then Continue While

                    tm.ParameterName = s

                    Try
                        clu.AddWithKey(tm, tm.ParameterName)
                    Catch
                    End Try
                Else
                    Exit While
                End If
            End While

        Catch
            ' A parse failure leaves no documented labels, but the declared parameters are still
            ' listed.
            clu = New EntryCollection
        End Try

        Try

            ' Only members with parameters get the parameter list.
            If Not (TypeOf Me.Member Is MethodMember Or TypeOf Me.Member Is PropertyDocumenter Or TypeOf Me.Member Is EventMember Or TypeOf Me.Member Is MethodDocumentation Or TypeOf Me.Member Is DelegateMember) Then
                clu = New EntryCollection
                Return clu

            Else
                Dim result As New EntryCollection

                Dim tdn As String
                Dim tm As DocReference
                Dim documentedLabel As String

                Dim tc As New DeclarationWriter(Member)
                For Each param As ParamInfo In Member.GetParamCollection()
                    tm = New DocReference(Repository)
                    tm.ParameterName = param.Name
                    documentedLabel = String.Empty
                    Try
                        documentedLabel = clu(param.Name).Label
                    Catch
                    End Try
                    If documentedLabel.Length > 0 Then
                        tm.Label = documentedLabel
                    End If

                    ' The type is formatted by a DeclarationWriter for this member. A normal
                    ' parameter gets its converted array suffix appended; a parameter array gets
                    ' [] instead.
                    tdn = tc.FormatTypeReference(param.TypeRef)
                    ' Array type
                    If Not param.IsParamArray Then
                        tdn &= DeclarationWriter.ConvertArrayBrackets(param.TypeRef.ArraySuffix)
                        tm.Qualifier = tdn
                    Else
                        tm.Qualifier = tdn & "[]"
                    End If
                    tm.UseRawText = True
                    tm.CrefName = tm.ParameterName
                    result.Add(tm)
                Next

                clu = result
            End If

        Catch
            clu = New EntryCollection
        End Try

        Return clu
    End Function

    ''' <summary>
    ''' Groups set elements by their param attribute into three lists, in the order each name first
    ''' appears. For params a, b, a, c, d: list one gets both a entries, list two gets b, list three
    ''' gets c, and d matches no slot and is dropped. All three lists are always returned, possibly
    ''' empty.
    ''' </summary>
    Public Function GetSettingsLists() As System.Collections.Generic.List(Of EntryCollection) Implements IProjectDocumentation.GetSettingsLists
        Dim firstParamName As String = String.Empty
        Dim secondParamName As String = String.Empty
        Dim thirdParamName As String = String.Empty
        Dim firstGroup As New EntryCollection
        Dim secondGroup As New EntryCollection
        Dim thirdGroup As New EntryCollection
        Dim settingsLists As New System.Collections.Generic.List(Of EntryCollection)
        settingsLists.Add(firstGroup)
        settingsLists.Add(secondGroup)
        settingsLists.Add(thirdGroup)

        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            Dim setting As DocReference
            While Not reader.EOF

                ' <set param="" const="" value="">
                If FindElement(reader, "set") Then

                    setting = New DocReference(Repository)
                    Dim paramName As String = String.Empty
                    Dim constText As String = String.Empty
                    Dim valueText As String = String.Empty
                    paramName = String.Empty
                    paramName = ReadAttribute(reader, "param")

                    constText = ReadAttribute(reader, "const")

                    valueText = ReadAttribute(reader, "value")

                    Dim label As String
                    label = ReadCurrentElementText(reader)
                    If Not label.Length = 0 Then setting.Label = label

                    If Not constText.Length = 0 Then setting.ConstantName = constText

                    If Not valueText.Length = 0 Then setting.ConstantValue = valueText

                    ' A set element without a param attribute is skipped after its content is
                    ' read.
                    If paramName.Length = 0 Then Continue While

                    setting.ParameterName = paramName
                    setting.CrefName = setting.ParameterName

                    ' The branches test the known names first and only then claim the first free
                    ' slot, so repeats of a name always land in the same list.
                    If Not firstParamName.Equals(paramName) Then

                        If Not secondParamName.Equals(paramName) Then

                            If Not thirdParamName.Equals(paramName) Then

                                If firstParamName.Length = 0 Then
                                    firstParamName = paramName
                                    firstGroup.Add(setting)
                                ElseIf secondParamName.Length = 0 Then

                                    secondParamName = paramName
                                    secondGroup.Add(setting)

                                ElseIf thirdParamName.Length = 0 Then

                                    thirdParamName = paramName
                                    thirdGroup.Add(setting)

                                End If

                            Else
                                thirdGroup.Add(setting)

                            End If

                        Else
                            secondGroup.Add(setting)

                        End If

                    Else
                        firstGroup.Add(setting)
                    End If

                Else
                    ' Returns once no more set elements follow.
                    Return settingsLists

                End If

            End While

        Catch
        End Try

        Return settingsLists

    End Function

    ''' <summary>
    ''' Returns the top-level summary, decoded; a summary inside overloads is ignored here.
    ''' </summary>
    Public Function GetSummary() As String Implements IProjectDocumentation.GetSummary
        Dim summary As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            summary = ReadElementText(reader, "summary", True)
        Catch
        End Try
        Return summary
    End Function

    ''' <summary>
    ''' Reads the summary inside the top-level overloads element, parsed again under a new root.
    ''' </summary>
    Public Function GetOverloadsSummary() As String Implements IProjectDocumentation.GetOverloadsSummary
        Dim result As String = String.Empty


        Try
            Dim stringReader As New IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.All

            Dim nodeContent As String = ReadElementInnerXml(reader, "overloads", True)
            If nodeContent.Length > 0 Then
                reader.Close()
                stringReader.Close()
                stringReader = New System.IO.StringReader("<overload>" & nodeContent & "</overload>")
                reader = New XmlTextReader(stringReader)
                reader.WhitespaceHandling = WhitespaceHandling.All
                result = ReadElementText(reader, "summary", True)

                ' Without a <summary>, use the whole text of the overloads node.
                If result.Length <= 0 Then
                    ' For "<overloads>Some text</overloads>" the whole inner text "Some text" is
                    ' used, cleaned as ReadElementText would do.
                    result = nodeContent.Trim

                    ' Replace the encapsulating CDATA
                    If Not IsEnabled Then result = RemoveCData(result)
                    result = DecodeText(result)

                End If
            End If

        Catch
        End Try

        Return result
    End Function

    Friend Function GetRemarks() As String Implements IProjectDocumentation.GetRemarks
        Dim remarks As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            remarks = ReadElementText(reader, "remarks", True)

        Catch
        End Try
        Return remarks
    End Function


    ''' <summary>
    ''' Like GetOverloadsSummary, but with no fallback: without remarks inside overloads the result
    ''' is empty.
    ''' </summary>
    Friend Function GetOverloadsRemarks() As String Implements IProjectDocumentation.GetOverloadsRemarks
        Dim result As String = String.Empty

        Try
            Dim stringReader As New IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(stringReader)
            reader.WhitespaceHandling = WhitespaceHandling.All

            Dim nodeContent As String = ReadElementInnerXml(reader, "overloads", True)
            If nodeContent.Length > 0 Then
                reader.Close()
                stringReader.Close()
                stringReader = New System.IO.StringReader("<overload>" & nodeContent & "</overload>")
                reader = New XmlTextReader(stringReader)
                reader.WhitespaceHandling = WhitespaceHandling.All
                result = ReadElementText(reader, "remarks", True)
            End If

        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' A fresh reader is needed for each tag, because ReadElementText consumes the stream only
    ''' forward.
    ''' </summary>
    Friend Function GetReturns() As String Implements IProjectDocumentation.GetReturns
        Dim returns As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader

            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            returns = ReadElementText(reader, "returns", True)
        Catch
        End Try
        Return returns
    End Function

    ''' <summary>
    ''' Reads the top-level value element; an empty or malformed comment yields an empty string.
    ''' </summary>
    Friend Function GetValue() As String Implements IProjectDocumentation.GetValue
        Dim valueText As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            valueText = ReadElementText(reader, "value", True)
        Catch
        End Try
        Return valueText
    End Function


    ''' <summary>
    ''' Reads the top-level author element with the same cleaning as the summary.
    ''' </summary>
    Friend Function GetAuthor() As String Implements IProjectDocumentation.GetAuthor
        Dim tr As IO.StringReader
        Dim reader As XmlTextReader
        Dim author As String = String.Empty
        Try
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            author = ReadElementText(reader, "author", True)
        Catch
        End Try
        Return author
    End Function


    ''' <summary>
    ''' Reads the top-level revision element.
    ''' </summary>
    Friend Function GetRevision() As String Implements IProjectDocumentation.GetRevision
        Dim revision As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            revision = ReadElementText(reader, "revision", True)
        Catch
        End Try
        Return revision
    End Function

    ''' <summary>
    ''' Reads the top-level version element.
    ''' </summary>
    Friend Function GetVersion() As String Implements IProjectDocumentation.GetVersion
        Dim version As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            version = ReadElementText(reader, "version", True)
        Catch
        End Try
        Return version
    End Function


    ''' <summary>
    ''' Builds one entry per configured user tag, labelled from the preferences with an empty
    ''' Qualifier, then fills each Qualifier from the matching tag in the comment. If a tag occurs
    ''' more than once, the last occurrence wins.
    ''' </summary>
    Friend Function GetUserTags() As EntryCollection Implements IProjectDocumentation.GetUserTags
        Dim clu As New EntryCollection
        Try

            For Each tmc As UserTag In _preferences.UserTags
                Dim tm As New DocReference(Repository)
                tm.Label = tmc.Label
                tm.Qualifier = String.Empty
                clu.Add(tm)
            Next

            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()
            ' Entries line up with tags only if GetNames returns the names in the same order as
            ' the loop above.
            Dim root() As String = _preferences.UserTags.GetNames()
            Dim j, i As Integer
            i = 0

            While Not reader.EOF
                i = i + 1
                j = FindAnyElement(reader, root)
                If j < 0 Then
                    Exit While
                Else
                    ' The zero-based index from FindAnyElement is shifted by one before it indexes
                    ' both clu and _preferences.UserTags.
                    j = j + 1
                    clu(j).Qualifier = ReadCurrentElementText(reader)

                    ' Use the tag's default text if the tag is empty in the XML comment.
                    If clu(j).Qualifier.Length = 0 AndAlso (_preferences.UserTags(j).EmptyValueText).Trim.Length > 0 Then
                        ' use default value
                        clu(j).Qualifier = _preferences.UserTags(j).EmptyValueText
                    End If
                End If
            End While
        Catch
        End Try
        Return clu
    End Function


    ''' <summary>
    ''' Reads the top-level includesource element and trims the result once more.
    ''' </summary>
    Friend Function GetIncludeSource() As String Implements IProjectDocumentation.GetIncludeSource
        Dim includeSource As String = String.Empty

        ' <includesource>html_text</includesource>
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            includeSource = ReadElementText(reader, "includesource", True)
            includeSource = Trim(includeSource)
        Catch
        End Try
        Return includeSource
    End Function

    ' <compilewhen>html_text</compilewhen>
    Friend Function GetCompileWhen() As String Implements IProjectDocumentation.GetCompileWhen
        ' Same pattern as GetIncludeSource, for the compilewhen element.
        Dim compileWhen As String = String.Empty
        Try
            Dim tr As IO.StringReader
            Dim reader As XmlTextReader
            tr = New System.IO.StringReader(XmlComment)
            reader = New XmlTextReader(tr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            compileWhen = ReadElementText(reader, "compilewhen", True)
            compileWhen = Trim(compileWhen)
        Catch
        End Try
        Return compileWhen
    End Function

    ''' <summary>
    ''' Finds the first threadsafety element at any depth. static and instance are true only for the
    ''' text "true" in any case; a missing attribute gives False. IsDefined stays False when no such
    ''' element exists.
    ''' </summary>
    Friend Function GetThreadSafety() As GenerationOptions Implements IProjectDocumentation.GetThreadSafety
        Dim threadSafetyInfo As New GenerationOptions
        threadSafetyInfo.IsDefined = False
        threadSafetyInfo.CustomText = String.Empty
        Try
            Dim sr As New System.IO.StringReader(XmlComment)
            Dim reader As New XmlTextReader(sr)
            reader.WhitespaceHandling = WhitespaceHandling.All
            reader.Read()

            ' <threadsafety>
            If FindElement(reader, "threadsafety") Then
                threadSafetyInfo.IsDefined = True

                threadSafetyInfo.IsStatic = (ReadAttribute(reader, "static")).Equals("true", StringComparison.InvariantCultureIgnoreCase)
                threadSafetyInfo.IsInstance = (ReadAttribute(reader, "instance")).Equals("true", StringComparison.InvariantCultureIgnoreCase)
                threadSafetyInfo.CustomText = ReadCurrentElementText(reader)
            End If

        Catch
        End Try

        Return threadSafetyInfo
    End Function

    ''' <summary>
    ''' Works on the raw lines, not on XmlComment, so includes and macros are left untouched. Each
    ''' direct child element of the root whose name is not known is appended as its outer XML, with
    ''' a CR between entries. A Nothing CommentLines or malformed XML returns an empty string.
    ''' </summary>
    Friend Function GetUnknownTopLevelTags() As String Implements IProjectDocumentation.GetUnknownTopLevelTags
        Dim unknownTags As String = String.Empty
        Try
            Dim document As New Xml.XmlDocument
            document.PreserveWhitespace = True
            Dim comment As String = "<xml_comment xml:space=""preserve"">"
            comment &= CommentLines.Join(vbCrLf)
            comment &= "</xml_comment>"
            document.LoadXml(comment)

            For Each node As XmlNode In document.DocumentElement.ChildNodes
                If node.NodeType <> XmlNodeType.Element Then Continue For
                If Me.IsKnownTag(node.Name) Then Continue For  ' Skip all known tags
                ' The trimmed check keeps a separator from coming before the first tag.
                If unknownTags.Trim.Length > 0 Then
                    unknownTags &= ChrW(13)
                End If
                unknownTags &= node.OuterXml
            Next
        Catch
        End Try

        Return unknownTags.Replace(vbCrLf, ChrW(13))   ' Convert to editor's newline sequence
    End Function

    ''' <summary>
    ''' The tag name is lowercased before it is compared with the built-in names and with the
    ''' lowercased user tag names.
    ''' </summary>
    Private Function IsKnownTag(ByVal tagName As String) As Boolean

        Dim names() As String = {"summary", "remarks", "typeparam", "param", "set", "value", "returns", "example", "author", "version", "revision", "includesource", "compilewhen", "seealso", "exception", "include", "permission", "threadsafety"}

        For Each name As String In names
            If tagName.ToLower.Equals(name) Then Return True
        Next

        ' User-defined tags are known too.
        For Each ut As UserTag In _preferences.UserTags
            If tagName.ToLower.Equals(ut.Name.ToLower) Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Turns CR LF into CR. When IsEnabled is false all entities are decoded. Otherwise only the
    ''' $CODE$...$END-CODE$ spans are decoded, using one-based InStr positions. For
    ''' "a&amp;lt;$CODE$x&amp;lt;y$END-CODE$b" the start is 6 and the end is 18, so "a&amp;lt;"
    ''' stays encoded, the span becomes "$CODE$x&lt;y$END-CODE$" and "b" follows.
    ''' </summary>
    Private Function DecodeText(ByVal text As String) As String

        'convert all \r\n to just \r, so we don't get double-spacing
        text = text.Replace(vbCrLf, vbCr)

        If Not IsEnabled Then
            Return DecodeEntities(text)

        Else
            ' Only the text inside $CODE$ blocks is decoded.
            Dim codeStart As Integer = 1
            Dim codeEnd As Integer = 1
            Dim before As String = String.Empty
            Dim after As String = text
            Dim code As String = String.Empty
            Dim original As String = text
            Dim ret As String = String.Empty
            Try
                While True
                    codeStart = InStr(text, "$CODE$")
                    If codeStart = 0 Then
                        Exit While

                    End If
                    ' The end marker is searched from the start of the remaining text, so an end
                    ' marker before the start marker stops the loop below.
                    codeEnd = InStr(text, "$END-CODE$")
                    If codeEnd = 0 Then
                        Exit While
                    End If
                    ' If code start is after code end, then exit, else convert text in code tags.
                    If codeStart > codeEnd Then
                        Exit While

                    End If
                    before = Left(text, codeStart - 1)
                    after = Mid(text, codeEnd + Len("$END-CODE$"))
                    code = Left(text, codeEnd + Len("$END-CODE$") - 1)
                    code = Mid(code, codeStart)
                    code = DecodeEntities(code)
                    ret &= before & code
                    text = after
                End While

                ' When the loop stops at once, after still holds the whole text, so text with no
                ' code span is returned unchanged.
                ret &= after
                Return ret
            Catch
                Return original
            End Try
        End If
    End Function

    ''' <summary>
    ''' Decodes only the five named XML entities; numeric character references are left as they are.
    ''' </summary>
    Private Function DecodeEntities(ByVal text As String) As String
        Dim sb As New StringBuilder(text)
        ' first replace all \r\n with just \r
        sb.Replace(vbCrLf, vbCr)
        ' decode "&amp;" to "&"
        sb.Replace("&amp;", "&")
        ' decode "&lt;" to "<"
        sb.Replace("&lt;", "<")
        ' decode "&gt;" to ">"
        sb.Replace("&gt;", ">")
        ' decode "&quot;" to """"
        sb.Replace("&quot;", """")
        ' decode "&apos;" to "'"
        sb.Replace("&apos;", "'")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The ampersand is encoded first, so the ampersands added by the later replacements are not
    ''' encoded again; "&lt;a href='x'&gt;" becomes "&amp;lt;a href=&amp;apos;x&amp;apos;&amp;gt;".
    ''' </summary>
    Private Function EncodeEntities(ByVal text As String) As String
        Dim sb As New StringBuilder(text)
        ' first replace all \r\n with just \r
        sb.Replace(vbCrLf, vbCr)

        ' encode "&" as "&amp;"
        sb.Replace("&", "&amp;")
        ' encode "<" as "&lt;"
        sb.Replace("<", "&lt;")
        ' encode ">" as "&gt;"
        sb.Replace(">", "&gt;")
        ' encode """" as "&quot;"
        sb.Replace("""", "&quot;")
        ' encode "'" as "&apos;"
        sb.Replace("'", "&apos;")

        Return sb.ToString
    End Function

#End Region

End Class
