Imports EnvDTE
Imports System.IO
Imports Zalnolor.VSdocman.Settings
Imports System.Text

''' <summary>
''' Class which provides transfer documentation info into user templates
''' </summary>
Partial Friend Class TemplateExpander

    ' Marker returned by the IN-NEW-FILE macro
    Friend Const SpecialCharacters As String = "~!@#$%^&*()|+_\?><;vbdocman':"

    ' True - apply the replace table (REPLACE-ON and REPLACE-OFF macros)
    Friend _replaceEnabled As Boolean
    ' Array of replace table definition
    Private _replaceTable As String()
    ' Counter for NEXT-ID macro
    Private _nextId As Int32
    ' Counter for COUNTER macro
    Private _counter As Int32
    ' Index of actual line in template file
    Private _lineIndex As Int32
    ' Empty list returned for missing values
    Private _emptyList As New EntryCollection
    ' Project profile for compile
    Private _projectProfile As ProjectProfile

    Friend _lineEnding As String = vbCrLf

    ' Dictionary for pattern and value
    Private _values As Dictionary(Of String, Object)

    ''' <summary>
    ''' Both counters restart at 1 and the replace table is switched off. Dictionary values and the
    ''' keyword style are kept. Before the first call both counters are 0.
    ''' </summary>
    Friend Sub ResetState()
        _nextId = 1
        _counter = 1
        _replaceEnabled = False
    End Sub

    ''' <summary>
    ''' LoadTemplateFile replaces the whole dictionary, so a reference taken before a load does not
    ''' see the new entries.
    ''' </summary>
    Friend Property Values As Dictionary(Of String, Object)
        Get
            Return _values
        End Get
        Set(ByVal value As Dictionary(Of String, Object))
            _values = value
        End Set
    End Property

    ' Variable to store string in preffered way (for MSDN-KEYWORD macro) from template file
    Dim _keywordLinkStyle As TopicNameResolver.LinkStyle = TopicNameResolver.LinkStyle.Unformatted
    Friend ReadOnly Property KeywordLinkStyle As TopicNameResolver.LinkStyle
        Get
            ' Unformatted means not yet resolved. Once set, the style is kept for the life of this
            ' instance; neither ResetState nor loading another template clears it. A missing
            ' MSDN-KEYWORD-FORMAT expands to "$MSDN-KEYWORD-FORMAT$" and so selects Standard.
            If _keywordLinkStyle = TopicNameResolver.LinkStyle.Unformatted Then
                If (Values IsNot Nothing) Then
                    Dim keywordFormat As String = Me.GetValue("MSDN-KEYWORD-FORMAT").Trim()
                    If keywordFormat.Equals("1") Then
                        _keywordLinkStyle = TopicNameResolver.LinkStyle.Msdn
                    ElseIf keywordFormat.Equals("2") Then
                        _keywordLinkStyle = TopicNameResolver.LinkStyle.Literal
                    ElseIf keywordFormat.Equals("3") Then
                        _keywordLinkStyle = TopicNameResolver.LinkStyle.Verbatim
                    Else
                        _keywordLinkStyle = TopicNameResolver.LinkStyle.Standard
                    End If
                Else
                    ' Before a template is loaded, Literal is returned without being stored, so a
                    ' later read can still resolve the style.
                    Return TopicNameResolver.LinkStyle.Literal
                End If
            End If
            Return _keywordLinkStyle
        End Get
    End Property

    Public Sub New(ByVal projectProfile As ProjectProfile)
        _projectProfile = projectProfile
    End Sub

    Friend Function LoadTemplateFile(ByVal templateFile As String, ByVal language As String, Optional ByVal silent As Boolean = False) As Int32
        ' Read the statistic file

        Dim retry As Boolean = True
        While retry
            retry = False

            Try
                ' Clear old values
                _lineIndex = 0
                Dim status As Int32 = 2
                Me.Values = New Dictionary(Of String, Object)
                Dim reader As StreamReader = File.OpenText(templateFile)
                status = 0

                ' Read
                While reader.Peek() <> -1
                    ' Entries load in this order: template file, CHR table, the documentation
                    ' language's localization, then en-US. Duplicates are ignored, so the first
                    ' definition wins and en-US only fills names still missing.
                    Me.ReadTemplateEntry(reader, templateFile)
                End While

                ' Close the file
                reader.Close()

                Try
                    ' Dictionary number and char for "$CHR##$" macro
                    For code As Int32 = 0 To 255
                        ' CHR0 to CHR255 are added before the replace table is expanded, so its
                        ' items can use $CHR##$ for characters that cannot be written literally,
                        ' such as a space. A template entry with one of these names makes Add
                        ' throw, which skips the remaining CHR entries and the replace table.
                        Values.Add("CHR" + code.ToString, Chr(code).ToString)
                    Next

                    ' This starts from a one-element array holding an empty string. If expanding
                    ' REPLACE-TABLE fails, no pair is left that can replace anything.
                    _replaceTable = Split("", " ")
                    _replaceTable = Me.ExpandSpaceSeparated(Me.GetStringValue("REPLACE-TABLE"))
                Catch
                End Try

                ' Line-ending character for code examples
                _lineEnding = GetStringValue("CODE-EOL")
                ' CODE-EOL is taken raw, without macro expansion. A missing or empty entry falls
                ' back to vbCrLf.
                If _lineEnding.Length = 0 Then _lineEnding = vbCrLf

                ' Read additional localizations
                Me.ReadLocalization(language, templateFile)

                ' Read additional localizations (as subset from en-US)
                Me.ReadLocalization("en-US", templateFile)

                ' Return back value
                LoadTemplateFile = status
            Catch ex As Exception

                ' A HandleFileError result of 0 means retry, and the whole load restarts with a
                ' fresh dictionary. Results 1 and 2 both end with 2.
                If Not silent Then
                    ' Error
                    Select Case FileSaver.HandleFileError(templateFile, ex, "reading")
                        Case 0
                            retry = True
                            Continue While
                        Case 1
                            LoadTemplateFile = 2
                            Exit Function
                        Case 2
                            LoadTemplateFile = 2
                            Exit Function
                    End Select
                End If

                ' Error
                LoadTemplateFile = 3
                ' Silent mode, or any other choice, ends the load with 3.
                Exit While
            End Try

        End While

    End Function

    ''' <summary>
    ''' Read the file with additional localization for particular documentation language
    ''' </summary>
    ''' <param name="language">Name of localization</param>
    ''' <param name="templateFile">Template file name (VSdm statistic file)</param>
    ''' <returns>Returns zero if read success or error number
    ''' </returns>
    Private Function ReadLocalization(ByVal language As String, ByVal templateFile As String) As Int32

        ' Stays 2 when the file is missing, and any error is swallowed. LoadTemplateFile does not
        ' check the result, so a missing localization goes unreported.
        ReadLocalization = 2

        Try

            ' Dirname
            Dim folder As String = Directory.GetParent(templateFile).FullName
            ' Localization files sit in a "localizations" folder beside the template and are named
            ' by language, e.g. en-US.txt.
            Dim fileName As String = Path.Combine(folder, "localizations")
            fileName = Path.Combine(fileName, language + ".txt")
            If File.Exists(fileName) Then
                ' Read the localization file
                Dim reader As StreamReader = File.OpenText(fileName)
                ReadLocalization = 0

                ' Read
                While reader.Peek() <> -1
                    Me.ReadTemplateEntry(reader, fileName)
                End While

                ' Close the file
                reader.Close()
            End If
        Catch
        End Try

    End Function

    ''' <summary>
    ''' Read replace from table and convert to the array.
    ''' </summary>
    ''' <param name="text">Text with replace pairs.</param>
    ''' <returns>Array of pairs.</returns>
    Friend Function ExpandSpaceSeparated(ByVal text As String) As String()
        ' Split pairs
        Dim pairs As String() = Split(text, " ", -1, CompareMethod.Text)

        ' Cut
        For index As Int32 = 0 To UBound(pairs)
            ' Items are expanded without the replace table. Every single space separates items, so
            ' "a b  c d" gives "a", "b", "", "c", "d", which shifts the pairing.
            pairs(index) = ExpandMacros(pairs(index))
        Next

        Return pairs
    End Function

    ''' <summary>
    ''' Write the line from the template file to the dictionary
    ''' </summary>
    ''' <param name="reader">StreamReader</param>
    ''' <param name="fileName">File name</param>
    Private Sub ReadTemplateEntry(ByVal reader As StreamReader, ByVal fileName As String)

        Dim macroName, macroValue, line As String
        Do
            ' Lines are skipped until one starts with "$" after left-trimming, so text between
            ' entries acts as a comment.
            If reader.Peek() = -1 Then
                Exit Sub
            Else
                line = reader.ReadLine

                ' Increment linecounter
                _lineIndex += 1

                ' Trim left
                line = LTrim(line)
            End If
        Loop While Left(line, 1) <> "$"

        ' Get macro name
        macroName = ParseMacroName(line)
        Dim lineNumber = _lineIndex
        ' we have to read until $end-template$
        If Mid(macroName, 1, 6).Equals("vbdoc-") Then
            Dim rawLine As String = String.Empty
            Dim builder As New StringBuilder("")
            Do
                ' Appending at the top of the loop keeps the terminator line out of the value; the
                ' first pass appends an empty string.
                builder = builder.Append(rawLine)
                If reader.Peek() = -1 Then
                    ' A block with no terminator is logged and dropped, and the rest of the file
                    ' has already been consumed.
                    HelpSettings.Logger.WriteEntry("ERROR (template file): Error in template file " + fileName + " on line " + lineNumber.ToString() + ". Terminating tag $end-" + macroName + " missing.", fileName, lineNumber, Integer.MinValue)
                    Exit Sub
                End If
                line = reader.ReadLine
                ' Lines are joined with vbCr alone, the separator that FindNextMacro and
                ' IFNOTEMPTY look for.
                rawLine = line + vbCr
                line = line.Trim()
            Loop Until line.Equals("$end-" + macroName)
            macroValue = builder.ToString()
        Else
            ' The +1 skips the leading "$" that ParseMacroName drops. Example: "$TYPE-CLASS$
            ' Class" gives the name "TYPE-CLASS$" (11 chars). Substring(12) is " Class", which is
            ' trimmed to "Class".
            macroValue = line.Substring(macroName.Length + 1)
            macroValue = macroValue.TrimStart()
        End If

        ' Cut ending $ from macro name
        If macroName.EndsWith("$") Then
            macroName = Left(macroName, Len(macroName) - 1)
        End If

        ' Cut ending vbCr from macro value
        If macroValue.EndsWith(vbCr) Then
            ' Drops the vbCr that ends the last line of a block value.
            macroValue = Left(macroValue, Len(macroValue) - 1)
        End If

        ' Add throws on a duplicate name and the error is swallowed, so the first definition of a
        ' name is the one kept.
        Try
            ' Add to dictionary
            Values.Add(macroName, macroValue)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Parse macro name
    ''' </summary>
    ''' <param name="name">string macro</param>
    ''' <returns>Macro name</returns>
    Private Function ParseMacroName(ByVal name As String) As String
        ' Chars for EndOf(name)
        Static endChars As Char() = New Char() {"$"c, " "c, ControlChars.Tab, ControlChars.Cr}

        ' Position of the first end char after the leading $
        Dim endIndex As Int32 = name.IndexOfAny(endChars, 1)
        ' Not exist Last char so not exist closing $ of macro. So return name (without dollar)
        If endIndex < 0 Then
            HelpSettings.Logger.WriteWarning("Wrong template file or wrong macro in comment. Wrong macro name " + name + ".")
            ' Input is expected to start with "$", which every return drops. With no terminator at
            ' all, everything after that dollar is returned.
            Return name.Substring(1)
        End If

        ' Return Macro
        If name.Chars(endIndex) = "$"c Then
            ' Substring(1, endIndex) keeps the closing dollar: "$COUNTER$ x" gives endIndex 8 and
            ' returns "COUNTER$". Callers use that trailing dollar to tell a closed macro from an
            ' unclosed one.
            Return name.Substring(1, endIndex).Trim() ' Trim inner spaces
        Else
            HelpSettings.Logger.WriteWarning("Wrong template file or wrong macro in comment. Wrong macro name " + name.Substring(0, endIndex) + ".")
            ' Stops before the space, tab or vbCr, so no closing dollar is returned.
            Return name.Substring(1, endIndex - 1)
        End If
    End Function

    ''' <summary>
    ''' Read the description text from template (when create TOC)
    ''' </summary>
    ''' <param name="templateFile">Template file name</param>
    ''' <param name="language">Vsdocman statistic file</param>
    ''' <returns>Description tag value from template</returns>
    Friend Function ReadDescription(ByVal templateFile As String, ByVal language As String) As String

        ' Default value
        ReadDescription = templateFile
        ' LoadTemplateFile replaces the dictionary, so the path macros are set after it. Silent
        ' mode turns a read failure into 3 without prompting.
        Dim status As Int32 = LoadTemplateFile(templateFile, language, True)

        If status <> 0 Then

            ' Error -> return error message as description
            ReadDescription = "Cannot read descriptionfrom " + templateFile + "file."
        Else

            ' Set path macros
            SetValue("VBDOC-PATH", HelpSettings.CurrentDocPath)

            ' Set path macros
            SetValue("OUTPUT-PATH", _projectProfile.ResolvedOutputPath)

            ' Read description value
            ReadDescription = GetValue("vbdoc-description")

            ' Remove VbCr
            ReadDescription = ReadDescription.Replace(vbCr, " ")
        End If

    End Function

    ''' <summary>
    ''' Add or change pair in dictionary
    ''' </summary>
    ''' <param name="macro">Macro</param>
    ''' <param name="value">Value of macro</param>
    Friend Sub SetValue(ByVal macro As String, ByVal value As String)
        ' Dictionary keys cannot be Nothing, so Nothing is stored under the empty name. Remove
        ' followed by Add overwrites an existing entry.
        If macro Is Nothing Then macro = String.Empty
        Values.Remove(macro)
        Values.Add(macro, value)
    End Sub

    Friend Sub SetObjectValue(ByVal macro As String, ByVal list As EntryCollection)
        If macro Is Nothing Then macro = String.Empty
        Values.Remove(macro)
        Values.Add(macro, list)
    End Sub

    Private Function GetStringValue(ByVal macro As String) As String
        ' Get value from dictionary
        Dim value As Object
        If Values.TryGetValue(macro, value) AndAlso Not value Is Nothing AndAlso TypeOf value Is String Then
            Return CStr(value)
        End If
        Return String.Empty
    End Function

    Private Function GetListValue(ByVal macro As String) As EntryCollection
        ' Get value from dictionary
        Dim value As Object
        If Values.TryGetValue(macro, value) AndAlso Not value Is Nothing AndAlso TypeOf value Is EntryCollection Then
            Return CType(value, EntryCollection)
        End If
        ' The same empty collection is returned for every missing or non-list value, so anything
        ' added to it would appear for all of them.
        Return _emptyList
    End Function

    ''' <summary>
    ''' Get the expanded value of a macro from the dictionary
    ''' </summary>
    ''' <param name="macro">Template macro</param>
    ''' <param name="keepDoubleDollar">True to keep $$ in the value</param>
    ''' <returns>Macro value if macro exist or the macro enclosed in $ if not exist</returns>
    Friend Function GetValue(ByVal macro As String, Optional ByVal keepDoubleDollar As Boolean = False) As String
        ' Get value from dictionary
        Try
            Dim value As Object
            ' A missing macro is returned wrapped in dollars, so it shows up unchanged in the
            ' output. A list value returns the bare name.
            If Values.TryGetValue(macro, value) = False Then
                Return "$" + macro + "$"
            End If

            If TypeOf value Is String Then
                Dim text As String = CStr(value)
                Dim expanded As String
                ' Only values of built-in macros get the replace table; values defined in the
                ' template file are expanded without it.
                If IsKnownMacro(macro) = False Then
                    expanded = ExpandMacros(text)
                Else
                    expanded = ExpandMacros(text, True)
                End If
                If keepDoubleDollar = False Then
                    expanded = expanded.Replace("$$", "$")
                End If
                Return expanded
            Else
                Return macro
            End If

        Catch
            ' Any failure, such as a Nothing name or no loaded dictionary, also yields the name in
            ' dollars.
            Return "$" + macro + "$"
        End Try
    End Function

    ''' <summary>
    ''' Check whether the macro is a known macro
    ''' </summary>
    ''' <param name="macro">for this macro</param>
    ''' <returns>True if macro exists</returns>
    Friend Function IsKnownMacro(ByVal macro As String) As Boolean

        ' Names are matched case-sensitively in a linear scan. Membership decides whether GetValue
        ' applies the replace table.
        Static knownMacros As String() = New String() {"VBDOC-PATH", "OUTPUT-PATH", "PROJECT-NAME", "NEXT-ID", "COUNTER", "RESET-COUNTER", "INC-COUNTER", "DEC-COUNTER", "SEE-LINK-LIST", "EXAMPLE-LINK-LIST", "APPLIES-LINK-LIST", "INDEX-LINK-LIST", "FORMS-LINK-LIST", "OBJECTS-LINK-LIST", "STDMODULES-LINK-LIST", "METHODS-LINK-LIST", "FUNCTIONS-LINK-LIST", "PROPS-LINK-LIST", "EVENTS-LINK-LIST", "VARS-LINK-LIST", "CONSTANTS-LINK-LIST", "GROUP-PROJECTS-LIST", "PARAM-LIST", "SET01-LIST", "SET02-LIST", "SET03-LIST", "LIST-ITEM-NUMBER", "LIST-ITEM-LABEL", "LIST-ITEM-FIRST", "LIST-ITEM-LAST", "LIST-ITEM", "LIST-ITEM-LOCATION", "LIST-ITEM-FILE", "LIST-ITEM-HELPID", "LIST-ITEM-PARAM", "LIST-ITEM-CONSTANT", "LIST-ITEM-VALUE", "MEMBER-NAME", "MEMBER-DESCRIPTION", "MEMBER-REMARKS", "MEMBER-RETURN", "MEMBER-NEEDS-PARENT", "MEMBER-AUTHOR", "MEMBER-REVISION", "MEMBER-VERSION", "MEMBER-USER1", "MEMBER-USER2", "MEMBER-USER3", "MEMBER-USER4", "MEMBER-USER5", "MEMBER-PUBLIC", "MEMBER-PRIVATE", "MEMBER-FRIEND", "MEMBER-DECLARATION", "MEMBER-SOURCECODE", "NAMESPACES-LINK-LIST", "STRUCTURES-LINK-LIST", "INTERFACES-LINK-LIST", "DELEGATES-LINK-LIST", "ENUMS-LINK-LIST", "SUPERCLASSES-LINK-LIST", "SUBCLASSES-LINK-LIST", "MEMBER-FULLNAME", "MEMBER-NAMESPACE", "MEMBER-ASSEMBLY-NAME", "MEMBER-PROTECTED-FRIEND", "MEMBER-PROTECTED", "MEMBER-LINK", "MEMBER-PARENT", "MEMBER-EXAMPLE", "EXCEPTIONS-LIST", "LIST-ITEM-COMMENT", "LIST-ITEM-TYPE", "HXCOMP-PATH", "CUSTOM-VAR1", "CUSTOM-VAR2", "CUSTOM-VAR3", "TEMPLATE-PATH", "CONSTRUCTORS-LINK-LIST", "LIST-ITEM-SUMMARY", "LIST-ITEM-FULLNAME", "MEMBER-PURE-NAME", "EXTERNAL-FILES-PATH", "LIST-ITEM-OBSOLETE", "MEMBER-OBSOLETE", "MEMBER-FLAGS-ATTRIBUTE", "EXTERNAL-FILES-LIST", "TYPE-PARAM-LIST", "LIST-ITEM-MSDN-A-KEYWORD", "LIST-ITEM-MSDN-WEB-FILENAME", "LIST-ITEM-SIMPLE-VBDECLARATION", "LIST-ITEM-SIMPLE-CSHARPDECLARATION", "LIST-ITEM-SIMPLE-CPPDECLARATION", "LIST-ITEM-SIMPLE-JSCRIPTDECLARATION", "MEMBER-CSHARP-DECLARATION", "MEMBER-CPP-DECLARATION", "MEMBER-JSCRIPT-DECLARATION", "LIST-ITEM-PUBLIC", "LIST-ITEM-PRIVATE", "LIST-ITEM-FRIEND", "LIST-ITEM-PROTECTED-FRIEND", "LIST-ITEM-PROTECTED", "LIST-ITEM-STATIC", "LIST-ITEM-SUPPORTS-NETCF", "MEMBER-CPP2-DECLARATION", "LIST-ITEM-SIMPLE-CPP2DECLARATION", "SUPPORTED-PLATFORMS", "SUPPORTED-NET-FRAMEWORK", "SUPPORTED-NET-CF", "SUPPORTED-XNA-FRAMEWORK", "COMPILING-SOLUTION-TO-SINGLE", "MEMBER-IS-VB", "MEMBER-IS-CSHARP", "HELP-TITLE", "CUSTOM-TOPICS-LINK-LIST", "DEFAULT-TOPIC-LINK", "USER-TAGS-LIST", "EXTENSION-METHODS-LINK-LIST", "MEMBER-ASSEMBLY-VERSION", "MEMBER-CREF", "MEMBER-PARENT-CREF", "LIST-ITEM-CREF", "MEMBER-IS-OPERATOR", "LIST-ITEM-IS-OPERATOR", "MEMBER-CREF-NOPREFIX-NOPARAMS", "MEMBER-NAME-NOPARAMS", "MEMBER-OVERLOADS-DESCRIPTION", "MEMBER-OVERLOADS-REMARKS", "MEMBER-OVERLOADS-EXAMPLE", "LIST-ITEM-OVERLOADS-SUMMARY", "PROJECT-NAME-SAFE", "SOLUTION-NAME", "SOLUTION-NAME-SAFE", "IMPLEMENTS-LINK-LIST", "MEMBER-DP-IDENTIFIER-FIELD", "MEMBER-IS-DEPENDENCY-PROPERTY", "MEMBER-IS-ATTACHED-PROPERTY", "MEMBER-DP-METADATA", "ATTACHED-PROPS-LINK-LIST", "FIELDS-LINK-LIST", "MEMBER-DECLARATION-PLAIN", "MEMBER-CSHARP-DECLARATION-PLAIN", "MEMBER-CPP-DECLARATION-PLAIN", "MEMBER-CPP2-DECLARATION-PLAIN", "MEMBER-JSCRIPT-DECLARATION-PLAIN", "MEMBER-THREADSAFETY-DEFINED", "MEMBER-THREADSAFETY-STATIC", "MEMBER-THREADSAFETY-INSTANCE", "MEMBER-THREADSAFETY-CUSTOM", "PERMISSIONS-LIST", "TOPIC-OUTLINE-LEVEL", "SUPPORTED-NET-FRAMEWORK-CLIENT-PROFILE", "SUPPORTED-PORTABLE-CLASS-LIBRARY", "SUPPORTED-NET-FOR-WINSTORE-APPS", "SUPPORTED-OTHERS", "HHC-PATH"}
        For Each knownMacro As String In knownMacros
            If knownMacro.Equals(macro) Then Return True
        Next

        Return False
    End Function

    ''' <summary>
    ''' Parser for string in template file
    ''' </summary>
    ''' <param name="text">Part of template file</param>
    ''' <param name="applyReplace">True to apply the replace table to the text outside of macros</param>
    ''' <returns>Text with expanded macros</returns>
    Private Function ExpandMacros(ByVal text As String, Optional ByVal applyReplace As Boolean = False) As String
        ' If string is empty
        If text.Length = 0 Then
            Return text
        End If

        ' Macro value
        Dim macroValue As String
        ' Position of character to parse from template
        Dim position As Int32 = 0
        Dim macroEnd As Int32
        ' Output string
        Dim builder As New StringBuilder("")
        While position < text.Length
            ' macroEnd is both the search limit and an output. FindNextMacro sets it to the
            ' macro's last character, and the IFNOTEMPTY and DOLIST handlers set it to the end of
            ' their whole block, so the next pass starts after it.
            macroEnd = text.Length - 1
            Dim start As Int32 = position
            Dim macroName As String = FindNextMacro(text, position, macroEnd)
            ' FindNextMacro leaves position at 0 when nothing is found, so it is moved to the end.
            ' The remaining text is then appended once and the loop ends.
            If macroName.Length = 0 Then
                position = text.Length
            End If
            Dim length As Int32 = position - start
            Dim plain As String = text.Substring(start, length)
            ' The replace table touches only literal text between macros, and only while
            ' REPLACE-ON is in effect and the caller asked for it. Macro values, including the
            ' IN-NEW-FILE marker, are appended unchanged. REPLACE-ON and REPLACE-OFF take effect
            ' from the next literal segment.
            If _replaceEnabled And applyReplace Then
                plain = ApplyReplaceTable(plain, _replaceTable)
            End If
            builder.Append(plain)

            ' No macro found
            If macroName.Length = 0 Then Continue While

            ' Catch IFNOTEMPTY and DOLIST macro
            If macroName.Equals("IFNOTEMPTY") Then
                macroValue = ExpandIfNotEmpty(text, position, macroEnd)
            ElseIf macroName.Equals("DOLIST") Then
                macroValue = ExpandDoList(text, position, macroEnd)

                ' Other macro
            ElseIf macroName.Equals("NEXT-ID") Then
                macroValue = GetNextId()
            ElseIf macroName.Equals("IN-NEW-FILE") Then
                macroValue = GetNewFileMarker()
            ElseIf macroName.Equals("COUNTER") Then
                macroValue = GetCounter()
            ElseIf macroName.Equals("RESET-COUNTER") Then
                macroValue = ResetCounter()
            ElseIf macroName.Equals("INC-COUNTER") Then
                macroValue = IncrementCounter()
            ElseIf macroName.Equals("DEC-COUNTER") Then
                macroValue = DecrementCounter()
            ElseIf macroName.Equals("REPLACE-ON") Then
                macroValue = ReplaceOn()
            ElseIf macroName.Equals("REPLACE-OFF") Then
                macroValue = ReplaceOff()
            Else
                ' Nested values keep "$$" so escaped dollars are collapsed exactly once, by the
                ' outermost GetValue. Collapsing at each level would turn "$$$$" into "$" rather
                ' than "$$".
                macroValue = GetValue(macroName, True)
            End If

            ' Save Macro value after parsing
            builder.Append(macroValue)
            position = macroEnd + 1
        End While
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Get next dollar word in text
    ''' </summary>
    ''' <param name="text">Text</param>
    ''' <param name="position">Start position - returns next position after dollar word</param>
    ''' <param name="endPosition">End of string position </param>
    ''' <returns>Next dollar word or empty string if does not exist </returns>
    Private Function FindNextMacro(ByVal text As String, ByRef position As Int32, ByRef endPosition As Int32) As String
        Dim found As Boolean = False
        ' endPosition only limits where a search may start; IndexOf scans to the end of text. "$$"
        ' is an escaped dollar: it is skipped here and stays doubled until the outermost GetValue
        ' collapses it.
        While position <= endPosition
            ' Control if macro (a word between 2 dollars)
            position = text.IndexOf("$"c, position)

            ' Position goes back to 0 when no dollar remains or only a last lone one; ExpandMacros
            ' relies on the empty name to jump to the end instead.
            If position < 0 OrElse position = text.Length - 1 Then
                position = 0
                Return String.Empty
            End If

            ' Substitutions for $
            ' $$ -> $
            If text.Chars(position + 1) = "$"c Then
                ' Substitutions for $
                position += 2
            Else
                found = True
                Exit While
            End If
        End While

        If Not found Then Return String.Empty

        ' Define end of keyword | end of line
        Dim lineEnd As Int32 = text.IndexOf(ControlChars.Cr, position)

        ' A macro name never runs past a vbCr, the line separator of block values.
        If lineEnd < 0 Then
            text = text.Substring(position)
        Else
            text = text.Substring(position, lineEnd - position)
        End If

        ' Parse macro name
        text = ParseMacroName(text)

        ' Position of end of macro
        endPosition = position + text.Length

        ' Returns for example: macroname or $macroname
        If text.Length > 0 AndAlso text.Chars(text.Length - 1) = "$"c Then
            text = text.Substring(0, text.Length - 1)
        Else
            text = "$" + text
        End If
        Return text
    End Function

    ''' <summary>
    ''' Method for replace macro values for [Language group] definition
    ''' </summary>
    ''' <param name="text">Text with replace macro</param>
    ''' <param name="replaceTable">Array vith replace table</param>
    ''' <returns>Replaced text</returns>
    Friend Function ApplyReplaceTable(ByVal text As String, ByVal replaceTable As String()) As String
        ' StringBuilder
        Dim builder As New StringBuilder(text)
        Try
            ' For macro
            For index As Int32 = 0 To replaceTable.Length - 1 Step 2
                Try
                    ' Search and replace
                    builder.Replace(replaceTable(index), replaceTable(index + 1))
                Catch
                End Try
            Next
        Catch
        End Try
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' Return COUNTER
    ''' </summary>
    ''' <returns>Value of COUNTER</returns>
    Private Function GetCounter() As String
        Return CStr(_counter)
    End Function

    ''' <summary>
    ''' Reset COUNTER
    ''' </summary>
    ''' <returns>Empty string</returns>
    Private Function ResetCounter() As String
        _counter = 1
        Return String.Empty
    End Function

    ''' <summary>
    ''' Increment COUNTER
    ''' </summary>
    ''' <returns>Empty string</returns>
    Private Function IncrementCounter() As String
        _counter += 1
        Return String.Empty
    End Function

    ''' <summary>
    ''' Decrement COUNTER
    ''' </summary>
    ''' <returns>Empty string</returns>
    Private Function DecrementCounter() As String
        ' The counter can go below zero; IsMacroEmpty treats only 0 as empty.
        _counter -= 1
        Return String.Empty
    End Function

    ''' <summary>
    ''' Increment NEXT-ID counter and return it
    ''' </summary>
    ''' <returns>Value of NEXT-ID counter</returns>
    Private Function GetNextId() As String
        ' Returns the current value and then advances it, so the first NEXT-ID after ResetState is
        ' "1".
        Dim id As String = CStr(_nextId)
        _nextId += 1
        Return id
    End Function

    ''' <summary>
    ''' Return the marker for IN-NEW-FILE macro
    ''' </summary>
    ''' <returns>Marker of a new file</returns>
    Private Function GetNewFileMarker() As String
        Return TemplateExpander.SpecialCharacters
    End Function

    Private Function ReplaceOn() As String
        _replaceEnabled = True
        Return String.Empty
    End Function

    Private Function ReplaceOff() As String
        _replaceEnabled = False
        Return String.Empty
    End Function

    ''' <summary>
    ''' IFNOTEMPTY macro - insert the block under this condition to output if the argument macro has value, otherwise the ELSEIF block
    ''' </summary>
    ''' <param name="text">Part of template file</param>
    ''' <param name="position">Position of the IFNOTEMPTY macro</param>
    ''' <param name="endPosition">Position of the end of the whole IFNOTEMPTY block</param>
    ''' <returns>Value of block for insert </returns>
    Private Function ExpandIfNotEmpty(ByVal text As String, ByVal position As Int32, ByRef endPosition As Int32) As String

        endPosition = position
        Dim macroStart As Int32 = position
        position = text.IndexOf(ControlChars.Cr, macroStart)

        If position < 0 Then
            endPosition = text.Length
            HelpSettings.Logger.WriteWarning("Template file. Wrong syntax of IFNOTEMPTY macro. Unfinished line.")
            Return String.Empty
        Else
            ' Argument macro of IFNOTEMPTY on the same line
            Dim argument As String = FindNextMacro(text, macroStart + 12, position - 1)
            ' A missing argument, or one naming a block macro, drops the rest of the tag's line.
            ' The lines below are then expanded as ordinary text.
            If argument.Length = 0 OrElse argument.Equals("DOLIST") OrElse argument.Equals("IFNOTEMPTY") Then
                HelpSettings.Logger.WriteWarning("Template file. Wrong argument """ + argument + """ of IFNOTEMPTY macro.")
                endPosition = position
                Return String.Empty
            End If

            Dim endStart, elseStart As Int32

            ' Shift one character
            position += 1

            ' Start of data block
            Dim blockStart As Int32 = position

            ' Start of ELSEIF block
            elseStart = -1

            ' Start of END-IFNOTEMPTY
            endStart = -1

            ' Find end of data block
            Dim depth As Int32 = 0 ' Deep nested IFNOTEMPTY
            ' depth counts nested IFNOTEMPTY tags, so ELSEIF and END-IFNOTEMPTY tags inside an
            ' inner block are passed over. Only the depth-0 END-IFNOTEMPTY ends the scan, by
            ' pushing position to text.Length.
            While position < text.Length
                endPosition = text.Length - 1
                Dim macroName As String = FindNextMacro(text, position, endPosition)
                If macroName.Length = 0 Then
                    position = text.Length
                Else
                    If macroName.Equals("IFNOTEMPTY") Then
                        depth += 1
                        position = endPosition + 1
                        Continue While
                    ElseIf macroName.Equals("ELSEIF") Then
                        ' If several depth-0 ELSEIF tags appear, the last one splits the block.
                        If depth = 0 Then elseStart = position
                    ElseIf macroName.Equals("END-IFNOTEMPTY") Then
                        If depth <> 0 Then
                            depth -= 1
                        Else
                            endStart = position
                            ' End of block found
                            endPosition = text.Length - 1
                        End If
                    End If
                    position = endPosition + 1
                End If
            End While
            If endStart = -1 Then
                ' Error: end macro not found
                HelpSettings.Logger.WriteWarning("Template file. Wrong syntax of IFNOTEMPTY macro. $END-IFNOTEMPTY tag missing.")
                ' Only the 12-character $IFNOTEMPTY$ tag is consumed. The argument and the whole
                ' block are then expanded as ordinary text, so the text of both branches appears
                ' in the output.
                endPosition = macroStart + 12 - 1
                Return String.Empty
            Else
                Dim block As String
                If elseStart = -1 Then
                    elseStart = endStart
                End If
                ' "$END-IFNOTEMPTY$" is 16 characters, so endPosition lands on its closing dollar
                ' and the caller resumes right after the tag. Text after the tag on the same line
                ' is kept.
                endPosition = endStart + 16 - 1
                If IsMacroEmpty(argument) Then
                    ' ElseIf macro section
                    Dim length As Int32 = endStart - (elseStart + 8)

                    ' "$ELSEIF$" is 8 characters. With no ELSEIF, elseStart equals endStart, so
                    ' length is -8 and the else block is empty. Example: "$IFNOTEMPTY$ $X$" + vbCr
                    ' + "A$ELSEIF$B$END-IFNOTEMPTY$" yields "A" when X has a value and "B"
                    ' otherwise.
                    If length <= 0 Then
                        block = String.Empty
                    Else
                        block = text.Substring(elseStart + 8, length)
                    End If

                    ' The chosen block is expanded recursively, so it may hold nested IFNOTEMPTY
                    ' and DOLIST blocks. The replace table is not applied to its literal text,
                    ' even while REPLACE-ON is active.
                    Return ExpandMacros(block, False)
                Else
                    ' IFNOTEMPTY section
                    block = text.Substring(blockStart, elseStart - blockStart)

                    Return ExpandMacros(block, False)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns true if the macro has no value
    ''' </summary>
    ''' <param name="macro">Macro name</param>
    ''' <returns>True if the macro value is empty or missing</returns>
    Private Function IsMacroEmpty(ByVal macro As String) As Boolean
        ' Return if empty
        Try
            ' COUNTER is one exception -> text is in block
            If macro.Equals("COUNTER") Then Return _counter = 0

            ' Get value from dictionary
            Dim value As Object
            ' COUNTER is tested above and counts as empty only at 0, not when negative. Other
            ' names are checked by their stored, unexpanded value. A missing name, an empty
            ' string, an empty list or any other type counts as empty. A string holding only
            ' macros that expand to nothing does not.
            If Values.TryGetValue(macro, value) = False Then Return True

            If TypeOf value Is String Then
                ' String
                Dim text As String = CStr(value)
                Return (text.Length = 0)
            ElseIf TypeOf value Is EntryCollection Then
                ' List
                Dim list As EntryCollection = CType(value, EntryCollection)
                Return (list.Count = 0)
            End If
            Return True
        Catch
            'Not in list
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Unlike GetValue, this does no expansion and no "$$" collapsing. Missing names come back in
    ''' dollars, and list values come back as the bare name.
    ''' </summary>
    Friend Function GetRawValue(ByVal macro As String) As String
        Dim value As Object
        If Values.TryGetValue(macro, value) = False Then
            Return "$" + macro + "$"
        ElseIf TypeOf (value) Is String Then
            Return CType(value, String)
        Else
            Return macro
        End If
    End Function

    Friend Function GetMemberTypeName(ByVal reference As DocReference) As String
        Dim typeName As String = String.Empty
        Try
            If reference.Target IsNot Nothing Then typeName = GetElementTypeName(reference.Target)
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetElementTypeName(ByVal element As CodeMember2) As String
        Dim typeName As String = String.Empty
        Try
            ' The first matching case wins, so reordering can change the name of an element that
            ' matches several types. Any other element, or an exception, gives an empty string.
            Select Case True
                Case TypeOf element Is ClassElement
                    If element.IsWinFormClass() = False Then
                        If element.ElementKind <> EnvDTE.vsCMElement.vsCMElementClass Then
                            ' WinForm classes are always named as classes. Other ClassElement
                            ' objects are named as modules unless their kind is vsCMElementClass.
                            typeName = GetModuleTypeName()
                        Else
                            typeName = GetClassTypeName()
                        End If
                    Else
                        typeName = GetClassTypeName()
                    End If
                Case TypeOf element Is EventMember
                    typeName = GetEventTypeName()
                Case TypeOf element Is IAttachedPropertyElement
                    typeName = GetAttachedPropertyTypeName()
                Case TypeOf element Is PropertyDocumenter
                    typeName = GetPropertyTypeName()
                Case TypeOf element Is VariableElement
                    typeName = GetVariableTypeName()
                Case TypeOf element Is FieldDocElement
                    typeName = GetConstantTypeName()
                Case TypeOf element Is MethodDocumentation
                    typeName = GetMethodTypeName()
                Case TypeOf element Is OperatorMember
                    typeName = GetOperatorTypeName()
                Case TypeOf element Is OperatorMethod
                    typeName = GetOperatorTypeName()
                Case TypeOf element Is MethodMember
                    Dim methodElement As MethodMember = CType(element, MethodMember)
                    ' Constructors get an empty name here.
                    If methodElement.FunctionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                        typeName = GetMethodTypeName()
                    End If
                Case TypeOf element Is DelegateMember
                    typeName = GetDelegateTypeName()
                Case TypeOf element Is EnumDocElement
                    typeName = GetEnumerationTypeName()
                Case TypeOf element Is InterfaceElement
                    typeName = GetInterfaceTypeName()
                Case TypeOf element Is StructureDocElement
                    typeName = GetStructureTypeName()
                Case TypeOf element Is NamespaceDocElement
                    typeName = GetNamespaceTypeName()
            End Select
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetClassTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Class"
            ' A template without TYPE-CLASS yields "$TYPE-CLASS$" from GetValue; the other TYPE-*
            ' getters below behave the same way.
            typeName = GetValue("TYPE-CLASS")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetModuleTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Module"
            typeName = GetValue("TYPE-MODULE")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetEventTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Event"
            typeName = GetValue("TYPE-EVENT")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetAttachedPropertyTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Attached Property"
            typeName = GetValue("TYPE-ATTACHED-PROPERTY")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetPropertyTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Property"
            typeName = GetValue("TYPE-PROPERTY")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetVariableTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Variable"
            typeName = GetValue("TYPE-VARIABLE")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetConstantTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Constant"
            typeName = GetValue("TYPE-CONSTANT")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetMethodTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Method"
            typeName = GetValue("TYPE-METHOD")
        Catch
        End Try
        Return typeName
    End Function


    Friend Function GetOperatorTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Operator"
            typeName = GetValue("TYPE-OPERATOR")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetDelegateTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Delegate"
            typeName = GetValue("TYPE-DELEGATE")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetEnumerationTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Enumeration"
            typeName = GetValue("TYPE-ENUMERATION")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetInterfaceTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Interface"
            typeName = GetValue("TYPE-INTERFACE")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetStructureTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Structure"
            typeName = GetValue("TYPE-STRUCTURE")
        Catch
        End Try
        Return typeName
    End Function


    Friend Function GetNamespaceTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Namespace"
            typeName = GetValue("TYPE-NAMESPACE")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetConstructorTypeName() As String
        Dim typeName As String
        ' Get value from dictionary
        Try
            typeName = "Constructor"
            typeName = GetValue("TYPE-CONSTRUCTOR")
        Catch
        End Try
        Return typeName
    End Function

    Friend Function GetDisplayText(ByVal reference As DocReference) As String
        ' Return empty string if multi member and split type Member and true content of more members
        If reference.Topic IsNot Nothing AndAlso reference.Topic.IsChapterWithoutText AndAlso Not GetValue("SPLIT").Equals("0") Then
            Return String.Empty
        Else
            Return reference.EncodedLink
        End If
    End Function

    Friend Function GetFormattedLink(ByVal reference As DocReference, ByVal style As TopicNameResolver.LinkStyle) As String
        Dim link As String = reference.ResolvedLink

        If Not String.IsNullOrEmpty(link) Then
            ' An "X=" link is treated as dead. It yields an empty link unless
            ' linkForExternalNotInFramework is set; otherwise the prefix is removed.
            If link.StartsWith("X=") Then
                If _projectProfile.linkForExternalNotInFramework = False Then Return String.Empty

                link = link.Substring(2)

                ' Dead links are logged only during AutoRefresh and only when the owning member is
                ' known.
                If (reference.OwnerMember IsNot Nothing) And HelpSettings.AutoRefresh Then
                    HelpSettings.Logger.WriteProfile("The dead link '" + link + "' was found in '" + reference.OwnerMember.UniqueCrefId + "' member.", reference.OwnerMember)
                End If
            End If

            If style <> TopicNameResolver.LinkStyle.Msdn Then
                link = TopicNameResolver.ResolveLinkTarget(link, style)
            Else
                ' The Msdn style uses the reference's ResolvedId and ignores the link text.
                link = reference.ResolvedId
            End If

            Return link
        Else
            Return String.Empty
        End If
    End Function

End Class
