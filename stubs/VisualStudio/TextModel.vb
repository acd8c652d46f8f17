' Stand-in for Visual Studio: the text of a document as the automation model edits it. A
' document's text is held in memory (TextBuffer); edit points (EditPoint, also serving as text
' point and virtual point), the selection (TextSelection) and the text document (TextDocument)
' read and change it, and the edit points follow the edits. Document.Save writes it back to its
' file. Only the members that the project calls do work; every other member throws
' NotImplementedException.

''' <summary>
''' A document's text as Visual Studio's edit points count it: a line break is one character. It
''' is kept with line feeds only, so that its offsets are those of the edit points; the text it
''' gives back has the document's own line breaks. Its edit points follow its edits: a point
''' after an insertion or deletion moves with the text after it.
''' </summary>
Friend Class TextBuffer

    Private m_text As String
    Private ReadOnly m_newLine As String
    Private m_lineStarts As List(Of Integer) = Nothing
    Private m_version As Integer = 0
    Private ReadOnly m_points As New List(Of WeakReference)

    Friend Sub New(ByVal text As String)
        ' A text that mixes LF and CRLF breaks, or that uses lone CR breaks, is given back and
        ' saved with CRLF throughout, whereas Visual Studio keeps each line's own line break.
        m_newLine = If(text.Contains(vbLf) AndAlso Not text.Contains(vbCrLf), vbLf, vbCrLf)
        m_text = Normalize(text)
    End Sub

    Friend Shared Function Normalize(ByVal text As String) As String
        Return text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
    End Function

    ''' <summary>
    ''' The text with line feeds only.
    ''' </summary>
    Friend ReadOnly Property Text As String
        Get
            Return m_text
        End Get
    End Property

    ''' <summary>
    ''' The text with the document's line breaks, as its file holds it.
    ''' </summary>
    Friend ReadOnly Property FileText As String
        Get
            Return m_text.Replace(vbLf, m_newLine)
        End Get
    End Property

    ''' <summary>
    ''' Changes with every edit.
    ''' </summary>
    Friend ReadOnly Property Version As Integer
        Get
            Return m_version
        End Get
    End Property

    Friend ReadOnly Property Length As Integer
        Get
            Return m_text.Length
        End Get
    End Property

    Friend Sub Track(ByVal point As EditPoint)
        If m_points.Count Mod 1000 = 999 Then
            m_points.RemoveAll(Function(reference) Not reference.IsAlive)
        End If
        m_points.Add(New WeakReference(point))
    End Sub

    Private ReadOnly Property LineStarts As List(Of Integer)
        Get
            If m_lineStarts Is Nothing Then
                m_lineStarts = New List(Of Integer) From {0}
                For i As Integer = 0 To m_text.Length - 1
                    If m_text(i) = vbLf Then
                        m_lineStarts.Add(i + 1)
                    End If
                Next
            End If
            Return m_lineStarts
        End Get
    End Property

    Friend ReadOnly Property LineCount As Integer
        Get
            Return LineStarts.Count
        End Get
    End Property

    ''' <summary>
    ''' The offset where a line (1-based) starts. A line outside the text is taken as its first
    ''' or last line.
    ''' </summary>
    Friend Function LineStart(ByVal line As Integer) As Integer
        Return LineStarts(Math.Min(Math.Max(line, 1), LineCount) - 1)
    End Function

    Friend Function LineLength(ByVal line As Integer) As Integer
        line = Math.Min(Math.Max(line, 1), LineCount)
        Dim lineEnd As Integer = If(line < LineCount, LineStarts(line) - 1, m_text.Length)
        Return lineEnd - LineStart(line)
    End Function

    ''' <summary>
    ''' The line (1-based) that holds an offset.
    ''' </summary>
    Friend Function LineOf(ByVal offset As Integer) As Integer
        Dim index As Integer = LineStarts.BinarySearch(Clamp(offset))
        Return If(index >= 0, index + 1, Not index)
    End Function

    ''' <summary>
    ''' The offset of a line and a character offset in it (both 1-based), each kept inside the
    ''' text; the character offset after a line's last character is its end.
    ''' </summary>
    Friend Function Offset(ByVal line As Integer, ByVal charOffset As Integer) As Integer
        line = Math.Min(Math.Max(line, 1), LineCount)
        Return LineStart(line) + Math.Min(Math.Max(charOffset, 1), LineLength(line) + 1) - 1
    End Function

    Friend Function Clamp(ByVal offset As Integer) As Integer
        Return Math.Min(Math.Max(offset, 0), m_text.Length)
    End Function

    ''' <summary>
    ''' The column where an offset shows, a tab reaching the next multiple of four.
    ''' </summary>
    Friend Function DisplayColumn(ByVal offset As Integer) As Integer
        Dim column As Integer = 1
        For i As Integer = LineStart(LineOf(offset)) To Clamp(offset) - 1
            ' A tab is always taken as four columns wide here, whereas Visual Studio uses the
            ' editor's tab size setting: for a tab followed by x, offset 1 shows at column 5 and
            ' offset 2 at column 6.
            column = If(m_text(i) = vbTab, ((column - 1) \ 4 + 1) * 4 + 1, column + 1)
        Next
        Return column
    End Function

    ''' <summary>
    ''' The text between two offsets, in either order.
    ''' </summary>
    Friend Function GetText(ByVal offset1 As Integer, ByVal offset2 As Integer) As String
        Dim first As Integer = Clamp(Math.Min(offset1, offset2))
        Return m_text.Substring(first, Clamp(Math.Max(offset1, offset2)) - first).Replace(vbLf, m_newLine)
    End Function

    ''' <summary>
    ''' The lines from start to the one before exclusiveEnd, without a line break after the last.
    ''' </summary>
    Friend Function GetLines(ByVal start As Integer, ByVal exclusiveEnd As Integer) As String
        start = Math.Max(start, 1)
        exclusiveEnd = Math.Min(exclusiveEnd, LineCount + 1)
        If exclusiveEnd <= start Then
            Return ""
        End If
        Return GetText(LineStart(start), LineStart(exclusiveEnd - 1) + LineLength(exclusiveEnd - 1))
    End Function

    ''' <summary>
    ''' Inserts text at an offset and returns its length as edit points count it.
    ''' </summary>
    Friend Function Insert(ByVal offset As Integer, ByVal text As String) As Integer
        text = Normalize(text)
        Dim at As Integer = Clamp(offset)
        m_text = m_text.Insert(at, text)
        Changed(Function(point) If(point > at, point + text.Length, point))
        Return text.Length
    End Function

    ''' <summary>
    ''' Deletes the text between two offsets, in either order.
    ''' </summary>
    Friend Sub Delete(ByVal offset1 As Integer, ByVal offset2 As Integer)
        Dim first As Integer = Clamp(Math.Min(offset1, offset2))
        Dim last As Integer = Clamp(Math.Max(offset1, offset2))
        m_text = m_text.Remove(first, last - first)
        Changed(Function(point) If(point <= first, point, If(point <= last, first, point - (last - first))))
    End Sub

    Private Sub Changed(ByVal move As Func(Of Integer, Integer))
        m_lineStarts = Nothing
        m_version += 1
        m_points.RemoveAll(Function(reference) Not reference.IsAlive)
        For Each reference As WeakReference In m_points
            Dim point As EditPoint = TryCast(reference.Target, EditPoint)
            If point IsNot Nothing Then
                point.Position = move(point.Position)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Where a text next stands from an offset on, or backwards the last place where it stands
    ''' wholly before the offset; -1 if it doesn't.
    ''' </summary>
    Friend Function Find(ByVal pattern As String, ByVal offset As Integer, ByVal backwards As Boolean, ByVal comparison As StringComparison) As Integer
        If backwards Then
            Return m_text.Substring(0, Clamp(offset)).LastIndexOf(pattern, comparison)
        End If
        Return m_text.IndexOf(pattern, Clamp(offset), comparison)
    End Function

    ''' <summary>
    ''' Gives the lines from first to the one before last the indentation of line last, the
    ''' statement under them: how the lines that the project inserts above a declaration (its
    ''' comment, its attribute) are formatted. Blank lines, and lines above a blank line, stay.
    ''' </summary>
    Friend Sub Reindent(ByVal first As Integer, ByVal last As Integer)
        Dim lastText As String = m_text.Substring(LineStart(last), LineLength(last))
        If lastText.Trim().Length = 0 Then
            Return
        End If
        Dim indent As String = lastText.Substring(0, lastText.Length - lastText.TrimStart().Length)
        For line As Integer = first To last - 1
            Dim lineText As String = m_text.Substring(LineStart(line), LineLength(line))
            Dim trimmed As String = lineText.TrimStart()
            If trimmed.Length > 0 Then
                Delete(LineStart(line), LineStart(line) + lineText.Length - trimmed.Length)
                Insert(LineStart(line), indent)
            End If
        Next
    End Sub

End Class

''' <summary>
''' A document's text, with the selection in it.
''' </summary>
Public Class TextDocument
    Implements EnvDTE.TextDocument

    Private ReadOnly m_document As Document
    Private ReadOnly m_buffer As TextBuffer
    Private ReadOnly m_selection As TextSelection

    Friend Sub New(ByVal document As Document, ByVal text As String)
        m_document = document
        m_buffer = New TextBuffer(text)
        m_selection = New TextSelection(Me)
    End Sub

    Friend ReadOnly Property Buffer As TextBuffer
        Get
            Return m_buffer
        End Get
    End Property

    Public Sub ClearBookmarks() Implements EnvDTE.TextDocument.ClearBookmarks
        Throw New NotImplementedException()
    End Sub

    Public Function MarkText(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextDocument.MarkText
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Pattern As String, ByVal Replace As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextDocument.ReplacePattern
        Throw New NotImplementedException()
    End Function

    Public Function CreateEditPoint(Optional ByVal TextPoint As EnvDTE.TextPoint = Nothing) As EnvDTE.EditPoint Implements EnvDTE.TextDocument.CreateEditPoint
        If TextPoint Is Nothing Then
            Return New EditPoint(Me, 0)
        End If
        Return New EditPoint(Me, TextPoint.AbsoluteCharOffset - 1)
    End Function

    Public Function ReplaceText(ByVal FindText As String, ByVal ReplaceWith As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextDocument.ReplaceText
        Throw New NotImplementedException()
    End Function

    Public Sub PrintOut() Implements EnvDTE.TextDocument.PrintOut
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.TextDocument.DTE
        Get
            Return m_document.DTE
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.Document Implements EnvDTE.TextDocument.Parent
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property Selection As EnvDTE.TextSelection Implements EnvDTE.TextDocument.Selection
        Get
            Return m_selection
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.TextDocument.StartPoint
        Get
            Return New EditPoint(Me, 0)
        End Get
    End Property

    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.TextDocument.EndPoint
        Get
            Return New EditPoint(Me, m_buffer.Length)
        End Get
    End Property

    Public Property Language As String Implements EnvDTE.TextDocument.Language
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property [Type] As String Implements EnvDTE.TextDocument.Type
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IndentSize As Integer Implements EnvDTE.TextDocument.IndentSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TabSize As Integer Implements EnvDTE.TextDocument.TabSize
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' A place in a document's text. It serves as edit point, text point and virtual point alike; no
''' point lies past the end of its line.
''' </summary>
Public Class EditPoint
    Implements EnvDTE.EditPoint
    Implements EnvDTE.VirtualPoint

    Private ReadOnly m_document As TextDocument
    Private m_offset As Integer

    Friend Sub New(ByVal document As TextDocument, ByVal offset As Integer)
        m_document = document
        m_offset = document.Buffer.Clamp(offset)
        document.Buffer.Track(Me)
    End Sub

    ''' <summary>
    ''' The offset into the document's text (0-based); the text moves it with its edits.
    ''' </summary>
    Friend Property Position As Integer
        Get
            Return m_offset
        End Get
        Set(value As Integer)
            m_offset = value
        End Set
    End Property

    Public Function EqualTo(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.EqualTo, EnvDTE.TextPoint.EqualTo, EnvDTE.VirtualPoint.EqualTo
        Return m_offset = OffsetOf(Point)
    End Function

    Public Function LessThan(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.LessThan, EnvDTE.TextPoint.LessThan, EnvDTE.VirtualPoint.LessThan
        Return m_offset < OffsetOf(Point)
    End Function

    Public Function GreaterThan(ByVal Point As EnvDTE.TextPoint) As Boolean Implements EnvDTE.EditPoint.GreaterThan, EnvDTE.TextPoint.GreaterThan, EnvDTE.VirtualPoint.GreaterThan
        Return m_offset > OffsetOf(Point)
    End Function

    Public Function TryToShow(Optional ByVal How As EnvDTE.vsPaneShowHow = CType(0, EnvDTE.vsPaneShowHow), Optional ByVal PointOrCount As Object = Nothing) As Boolean Implements EnvDTE.EditPoint.TryToShow, EnvDTE.TextPoint.TryToShow, EnvDTE.VirtualPoint.TryToShow
        ' Nothing is shown here, so the point counts as shown.
        Return True
    End Function

    Public Function CreateEditPoint() As EnvDTE.EditPoint Implements EnvDTE.EditPoint.CreateEditPoint, EnvDTE.TextPoint.CreateEditPoint, EnvDTE.VirtualPoint.CreateEditPoint
        Return New EditPoint(m_document, m_offset)
    End Function

    Public Sub CharLeft(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.CharLeft
        MoveTo(m_offset - Count)
    End Sub

    Public Sub CharRight(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.CharRight
        MoveTo(m_offset + Count)
    End Sub

    Public Sub EndOfLine() Implements EnvDTE.EditPoint.EndOfLine
        m_offset = Buffer.LineStart(Line) + LineLength
    End Sub

    Public Sub StartOfLine() Implements EnvDTE.EditPoint.StartOfLine
        m_offset = Buffer.LineStart(Line)
    End Sub

    Public Sub EndOfDocument() Implements EnvDTE.EditPoint.EndOfDocument
        m_offset = Buffer.Length
    End Sub

    Public Sub StartOfDocument() Implements EnvDTE.EditPoint.StartOfDocument
        m_offset = 0
    End Sub

    Public Sub WordLeft(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.WordLeft
        Throw New NotImplementedException()
    End Sub

    Public Sub WordRight(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.WordRight
        ' A word ends where a run of letters, digits and underscores, or any other single
        ' character, is followed by blanks; the point stops at the start of the next word.
        For i As Integer = 1 To Count
            Dim text As String = Buffer.Text
            If m_offset < text.Length AndAlso IsWordChar(text(m_offset)) Then
                While m_offset < text.Length AndAlso IsWordChar(text(m_offset))
                    m_offset += 1
                End While
            ElseIf m_offset < text.Length AndAlso Not Char.IsWhiteSpace(text(m_offset)) Then
                m_offset += 1
            End If
            While m_offset < text.Length AndAlso Char.IsWhiteSpace(text(m_offset))
                m_offset += 1
            End While
        Next
    End Sub

    Public Sub LineUp(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.LineUp
        MoveToLine(Line - Count)
    End Sub

    Public Sub LineDown(Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.LineDown
        MoveToLine(Line + Count)
    End Sub

    Public Sub MoveToPoint(ByVal Point As EnvDTE.TextPoint) Implements EnvDTE.EditPoint.MoveToPoint
        m_offset = OffsetOf(Point)
    End Sub

    Public Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer) Implements EnvDTE.EditPoint.MoveToLineAndOffset
        m_offset = Buffer.Offset(Line, Offset)
    End Sub

    Public Sub MoveToAbsoluteOffset(ByVal Offset As Integer) Implements EnvDTE.EditPoint.MoveToAbsoluteOffset
        MoveTo(Offset - 1)
    End Sub

    Public Sub SetBookmark() Implements EnvDTE.EditPoint.SetBookmark
        Throw New NotImplementedException()
    End Sub

    Public Sub ClearBookmark() Implements EnvDTE.EditPoint.ClearBookmark
        Throw New NotImplementedException()
    End Sub

    Public Function NextBookmark() As Boolean Implements EnvDTE.EditPoint.NextBookmark
        Throw New NotImplementedException()
    End Function

    Public Function PreviousBookmark() As Boolean Implements EnvDTE.EditPoint.PreviousBookmark
        Throw New NotImplementedException()
    End Function

    Public Sub PadToColumn(ByVal Column As Integer) Implements EnvDTE.EditPoint.PadToColumn
        Throw New NotImplementedException()
    End Sub

    Public Sub Insert(ByVal [Text] As String) Implements EnvDTE.EditPoint.Insert
        m_offset += Buffer.Insert(m_offset, [Text])
    End Sub

    Public Sub InsertFromFile(ByVal File As String) Implements EnvDTE.EditPoint.InsertFromFile
        Throw New NotImplementedException()
    End Sub

    Public Function GetText(ByVal PointOrCount As Object) As String Implements EnvDTE.EditPoint.GetText
        Return Buffer.GetText(m_offset, OffsetOf(PointOrCount))
    End Function

    Public Function GetLines(ByVal Start As Integer, ByVal ExclusiveEnd As Integer) As String Implements EnvDTE.EditPoint.GetLines
        Return Buffer.GetLines(Start, ExclusiveEnd)
    End Function

    Public Sub Copy(ByVal PointOrCount As Object, Optional ByVal Append As Boolean = False) Implements EnvDTE.EditPoint.Copy
        Throw New NotImplementedException()
    End Sub

    Public Sub Cut(ByVal PointOrCount As Object, Optional ByVal Append As Boolean = False) Implements EnvDTE.EditPoint.Cut
        Throw New NotImplementedException()
    End Sub

    Public Sub Delete(ByVal PointOrCount As Object) Implements EnvDTE.EditPoint.Delete
        Buffer.Delete(m_offset, OffsetOf(PointOrCount))
    End Sub

    Public Sub Paste() Implements EnvDTE.EditPoint.Paste
        Throw New NotImplementedException()
    End Sub

    Public Function [ReadOnly](ByVal PointOrCount As Object) As Boolean Implements EnvDTE.EditPoint.ReadOnly
        Throw New NotImplementedException()
    End Function

    Public Function FindPattern(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByRef EndPoint As EnvDTE.EditPoint = Nothing, Optional ByRef Tags As EnvDTE.TextRanges = Nothing) As Boolean Implements EnvDTE.EditPoint.FindPattern
        ' Found: this point moves to the start of the match and EndPoint to its end.
        Dim options As EnvDTE.vsFindOptions = CType(vsFindOptionsValue, EnvDTE.vsFindOptions)
        Dim comparison As StringComparison = If((options And EnvDTE.vsFindOptions.vsFindOptionsMatchCase) <> 0, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
        ' Of the find options, only MatchCase and Backwards are read, and the pattern is always
        ' matched as literal text, so RegularExpression, MatchWholeWord and the other
        ' vsFindOptions flags that Visual Studio honours change nothing here, and Tags is never
        ' set.
        Dim found As Integer = Buffer.Find(TextBuffer.Normalize(Pattern), m_offset, (options And EnvDTE.vsFindOptions.vsFindOptionsBackwards) <> 0, comparison)
        If found < 0 Then
            Return False
        End If
        m_offset = found
        If EndPoint Is Nothing Then
            EndPoint = New EditPoint(m_document, found)
        End If
        EndPoint.MoveToAbsoluteOffset(found + TextBuffer.Normalize(Pattern).Length + 1)
        Return True
    End Function

    Public Function ReplacePattern(ByVal Point As EnvDTE.TextPoint, ByVal Pattern As String, ByVal Replace As String, Optional ByVal vsFindOptionsValue As Integer = 0, Optional ByRef Tags As EnvDTE.TextRanges = Nothing) As Boolean Implements EnvDTE.EditPoint.ReplacePattern
        Throw New NotImplementedException()
    End Function

    Public Sub Indent(Optional ByVal Point As EnvDTE.TextPoint = Nothing, Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.Indent
        Throw New NotImplementedException()
    End Sub

    Public Sub Unindent(Optional ByVal Point As EnvDTE.TextPoint = Nothing, Optional ByVal Count As Integer = 1) Implements EnvDTE.EditPoint.Unindent
        Throw New NotImplementedException()
    End Sub

    Public Sub SmartFormat(ByVal Point As EnvDTE.TextPoint) Implements EnvDTE.EditPoint.SmartFormat
        ' Visual Studio formats the text between the two points by the language's rules; this stub
        ' only gives the lines from this point's line down the indentation of Point's line, and it
        ' changes nothing when Point lies on or above this point's line.
        Buffer.Reindent(Line, Buffer.LineOf(OffsetOf(Point)))
    End Sub

    Public Sub OutlineSection(ByVal PointOrCount As Object) Implements EnvDTE.EditPoint.OutlineSection
        Throw New NotImplementedException()
    End Sub

    Public Sub ReplaceText(ByVal PointOrCount As Object, ByVal [Text] As String, ByVal Flags As Integer) Implements EnvDTE.EditPoint.ReplaceText
        Throw New NotImplementedException()
    End Sub

    Public Sub ChangeCase(ByVal PointOrCount As Object, ByVal How As EnvDTE.vsCaseOptions) Implements EnvDTE.EditPoint.ChangeCase
        Throw New NotImplementedException()
    End Sub

    Public Sub DeleteWhitespace(Optional ByVal Direction As EnvDTE.vsWhitespaceOptions = CType(0, EnvDTE.vsWhitespaceOptions)) Implements EnvDTE.EditPoint.DeleteWhitespace
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.EditPoint.DTE, EnvDTE.TextPoint.DTE, EnvDTE.VirtualPoint.DTE
        Get
            Return m_document.DTE
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.TextDocument Implements EnvDTE.EditPoint.Parent, EnvDTE.TextPoint.Parent, EnvDTE.VirtualPoint.Parent
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property Line As Integer Implements EnvDTE.EditPoint.Line, EnvDTE.TextPoint.Line, EnvDTE.VirtualPoint.Line
        Get
            Return Buffer.LineOf(m_offset)
        End Get
    End Property

    Public ReadOnly Property LineCharOffset As Integer Implements EnvDTE.EditPoint.LineCharOffset, EnvDTE.TextPoint.LineCharOffset, EnvDTE.VirtualPoint.LineCharOffset
        Get
            Return m_offset - Buffer.LineStart(Line) + 1
        End Get
    End Property

    Public ReadOnly Property AbsoluteCharOffset As Integer Implements EnvDTE.EditPoint.AbsoluteCharOffset, EnvDTE.TextPoint.AbsoluteCharOffset, EnvDTE.VirtualPoint.AbsoluteCharOffset
        Get
            Return m_offset + 1
        End Get
    End Property

    Public ReadOnly Property DisplayColumn As Integer Implements EnvDTE.EditPoint.DisplayColumn, EnvDTE.TextPoint.DisplayColumn, EnvDTE.VirtualPoint.DisplayColumn
        Get
            Return Buffer.DisplayColumn(m_offset)
        End Get
    End Property

    Public ReadOnly Property AtEndOfDocument As Boolean Implements EnvDTE.EditPoint.AtEndOfDocument, EnvDTE.TextPoint.AtEndOfDocument, EnvDTE.VirtualPoint.AtEndOfDocument
        Get
            Return m_offset = Buffer.Length
        End Get
    End Property

    Public ReadOnly Property AtStartOfDocument As Boolean Implements EnvDTE.EditPoint.AtStartOfDocument, EnvDTE.TextPoint.AtStartOfDocument, EnvDTE.VirtualPoint.AtStartOfDocument
        Get
            Return m_offset = 0
        End Get
    End Property

    Public ReadOnly Property AtEndOfLine As Boolean Implements EnvDTE.EditPoint.AtEndOfLine, EnvDTE.TextPoint.AtEndOfLine, EnvDTE.VirtualPoint.AtEndOfLine
        Get
            Return LineCharOffset > LineLength
        End Get
    End Property

    Public ReadOnly Property AtStartOfLine As Boolean Implements EnvDTE.EditPoint.AtStartOfLine, EnvDTE.TextPoint.AtStartOfLine, EnvDTE.VirtualPoint.AtStartOfLine
        Get
            Return LineCharOffset = 1
        End Get
    End Property

    Public ReadOnly Property LineLength As Integer Implements EnvDTE.EditPoint.LineLength, EnvDTE.TextPoint.LineLength, EnvDTE.VirtualPoint.LineLength
        Get
            Return Buffer.LineLength(Line)
        End Get
    End Property

    Public ReadOnly Property CodeElement(ByVal Scope As EnvDTE.vsCMElement) As EnvDTE.CodeElement Implements EnvDTE.EditPoint.CodeElement, EnvDTE.TextPoint.CodeElement, EnvDTE.VirtualPoint.CodeElement
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property VirtualCharOffset As Integer Implements EnvDTE.VirtualPoint.VirtualCharOffset
        Get
            ' No point lies past the end of its line here.
            Return LineCharOffset
        End Get
    End Property

    Public ReadOnly Property VirtualDisplayColumn As Integer Implements EnvDTE.VirtualPoint.VirtualDisplayColumn
        Get
            Return DisplayColumn
        End Get
    End Property

    Private ReadOnly Property Buffer As TextBuffer
        Get
            Return m_document.Buffer
        End Get
    End Property

    ''' <summary>
    ''' The offset of a text point, or of a count of characters from here (back when negative).
    ''' </summary>
    Private Function OffsetOf(ByVal pointOrCount As Object) As Integer
        If TypeOf pointOrCount Is EnvDTE.TextPoint Then
            Return DirectCast(pointOrCount, EnvDTE.TextPoint).AbsoluteCharOffset - 1
        End If
        Return Buffer.Clamp(m_offset + CInt(pointOrCount))
    End Function

    Private Sub MoveTo(ByVal offset As Integer)
        m_offset = Buffer.Clamp(offset)
    End Sub

    ''' <summary>
    ''' Moves to a line, at the same character offset where the line is long enough; before the
    ''' first line is the start of the document, after the last its end.
    ''' </summary>
    Private Sub MoveToLine(ByVal line As Integer)
        If line < 1 Then
            m_offset = 0
        ElseIf line > Buffer.LineCount Then
            m_offset = Buffer.Length
        Else
            m_offset = Buffer.Offset(line, LineCharOffset)
        End If
    End Sub

    Private Shared Function IsWordChar(ByVal c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c
    End Function

End Class

''' <summary>
''' The selection in a document: from its anchor point to its active point, the caret.
''' </summary>
Public Class TextSelection
    Implements EnvDTE.TextSelection

    Private ReadOnly m_document As TextDocument
    Private m_anchor As EditPoint
    Private m_active As EditPoint

    Friend Sub New(ByVal document As TextDocument)
        m_document = document
        m_anchor = New EditPoint(document, 0)
        m_active = New EditPoint(document, 0)
    End Sub

    Public Sub ChangeCase(ByVal How As EnvDTE.vsCaseOptions) Implements EnvDTE.TextSelection.ChangeCase
        Throw New NotImplementedException()
    End Sub

    Public Sub CharLeft(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.CharLeft
        Throw New NotImplementedException()
    End Sub

    Public Sub CharRight(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.CharRight
        Throw New NotImplementedException()
    End Sub

    Public Sub ClearBookmark() Implements EnvDTE.TextSelection.ClearBookmark
        Throw New NotImplementedException()
    End Sub

    Public Sub Collapse() Implements EnvDTE.TextSelection.Collapse
        Throw New NotImplementedException()
    End Sub

    Public Sub OutlineSection() Implements EnvDTE.TextSelection.OutlineSection
        Throw New NotImplementedException()
    End Sub

    Public Sub Copy() Implements EnvDTE.TextSelection.Copy
        Throw New NotImplementedException()
    End Sub

    Public Sub Cut() Implements EnvDTE.TextSelection.Cut
        Throw New NotImplementedException()
    End Sub

    Public Sub Paste() Implements EnvDTE.TextSelection.Paste
        Throw New NotImplementedException()
    End Sub

    Public Sub Delete(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.Delete
        Throw New NotImplementedException()
    End Sub

    Public Sub DeleteLeft(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.DeleteLeft
        Throw New NotImplementedException()
    End Sub

    Public Sub DeleteWhitespace(Optional ByVal Direction As EnvDTE.vsWhitespaceOptions = CType(0, EnvDTE.vsWhitespaceOptions)) Implements EnvDTE.TextSelection.DeleteWhitespace
        Throw New NotImplementedException()
    End Sub

    Public Sub EndOfLine(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.EndOfLine
        Throw New NotImplementedException()
    End Sub

    Public Sub StartOfLine(Optional ByVal Where As EnvDTE.vsStartOfLineOptions = CType(0, EnvDTE.vsStartOfLineOptions), Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.StartOfLine
        Throw New NotImplementedException()
    End Sub

    Public Sub EndOfDocument(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.EndOfDocument
        Throw New NotImplementedException()
    End Sub

    Public Sub StartOfDocument(Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.StartOfDocument
        Throw New NotImplementedException()
    End Sub

    Public Function FindPattern(ByVal Pattern As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.FindPattern
        Throw New NotImplementedException()
    End Function

    Public Function ReplacePattern(ByVal Pattern As String, ByVal Replace As String, ByVal vsFindOptionsValue As Integer, ByRef Tags As EnvDTE.TextRanges) As Boolean Implements EnvDTE.TextSelection.ReplacePattern
        Throw New NotImplementedException()
    End Function

    Public Function FindText(ByVal Pattern As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.FindText
        Throw New NotImplementedException()
    End Function

    Public Function ReplaceText(ByVal Pattern As String, ByVal Replace As String, Optional ByVal vsFindOptionsValue As Integer = 0) As Boolean Implements EnvDTE.TextSelection.ReplaceText
        Throw New NotImplementedException()
    End Function

    Public Sub GotoLine(ByVal Line As Integer, Optional ByVal [Select] As Boolean = False) Implements EnvDTE.TextSelection.GotoLine
        m_active.MoveToLineAndOffset(Line, 1)
        m_anchor.MoveToPoint(m_active)
        If [Select] Then
            m_active.LineDown(1)
        End If
    End Sub

    Public Sub Indent(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.Indent
        Throw New NotImplementedException()
    End Sub

    Public Sub Unindent(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.Unindent
        Throw New NotImplementedException()
    End Sub

    Public Sub Insert(ByVal [Text] As String, Optional ByVal vsInsertFlagsCollapseToEndValue As Integer = 1) Implements EnvDTE.TextSelection.Insert
        Throw New NotImplementedException()
    End Sub

    Public Sub InsertFromFile(ByVal File As String) Implements EnvDTE.TextSelection.InsertFromFile
        Throw New NotImplementedException()
    End Sub

    Public Sub LineDown(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.LineDown
        Throw New NotImplementedException()
    End Sub

    Public Sub LineUp(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.LineUp
        Throw New NotImplementedException()
    End Sub

    Public Sub MoveToPoint(ByVal Point As EnvDTE.TextPoint, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToPoint
        Throw New NotImplementedException()
    End Sub

    Public Sub MoveToLineAndOffset(ByVal Line As Integer, ByVal Offset As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToLineAndOffset
        m_active.MoveToLineAndOffset(Line, Offset)
        CollapseUnless(Extend)
    End Sub

    Public Sub MoveToAbsoluteOffset(ByVal Offset As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToAbsoluteOffset
        m_active.MoveToAbsoluteOffset(Offset)
        CollapseUnless(Extend)
    End Sub

    Public Sub NewLine(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.NewLine
        Throw New NotImplementedException()
    End Sub

    Public Sub SetBookmark() Implements EnvDTE.TextSelection.SetBookmark
        Throw New NotImplementedException()
    End Sub

    Public Function NextBookmark() As Boolean Implements EnvDTE.TextSelection.NextBookmark
        Throw New NotImplementedException()
    End Function

    Public Function PreviousBookmark() As Boolean Implements EnvDTE.TextSelection.PreviousBookmark
        Throw New NotImplementedException()
    End Function

    Public Sub PadToColumn(ByVal Column As Integer) Implements EnvDTE.TextSelection.PadToColumn
        Throw New NotImplementedException()
    End Sub

    Public Sub SmartFormat() Implements EnvDTE.TextSelection.SmartFormat
        Throw New NotImplementedException()
    End Sub

    Public Sub SelectAll() Implements EnvDTE.TextSelection.SelectAll
        m_anchor.StartOfDocument()
        m_active.EndOfDocument()
    End Sub

    Public Sub SelectLine() Implements EnvDTE.TextSelection.SelectLine
        Throw New NotImplementedException()
    End Sub

    Public Sub SwapAnchor() Implements EnvDTE.TextSelection.SwapAnchor
        Dim anchor As EditPoint = m_anchor
        m_anchor = m_active
        m_active = anchor
    End Sub

    Public Sub Tabify() Implements EnvDTE.TextSelection.Tabify
        Throw New NotImplementedException()
    End Sub

    Public Sub Untabify() Implements EnvDTE.TextSelection.Untabify
        Throw New NotImplementedException()
    End Sub

    Public Sub WordLeft(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.WordLeft
        Throw New NotImplementedException()
    End Sub

    Public Sub WordRight(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.WordRight
        Throw New NotImplementedException()
    End Sub

    Public Sub Backspace(Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.Backspace
        Throw New NotImplementedException()
    End Sub

    Public Sub Cancel() Implements EnvDTE.TextSelection.Cancel
        Throw New NotImplementedException()
    End Sub

    Public Sub DestructiveInsert(ByVal [Text] As String) Implements EnvDTE.TextSelection.DestructiveInsert
        Throw New NotImplementedException()
    End Sub

    Public Sub MoveTo(ByVal Line As Integer, ByVal Column As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveTo
        Throw New NotImplementedException()
    End Sub

    Public Sub MoveToDisplayColumn(ByVal Line As Integer, ByVal Column As Integer, Optional ByVal Extend As Boolean = False) Implements EnvDTE.TextSelection.MoveToDisplayColumn
        Throw New NotImplementedException()
    End Sub

    Public Sub PageUp(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.PageUp
        Throw New NotImplementedException()
    End Sub

    Public Sub PageDown(Optional ByVal Extend As Boolean = False, Optional ByVal Count As Integer = 1) Implements EnvDTE.TextSelection.PageDown
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.TextSelection.DTE
        Get
            Return m_document.DTE
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.TextDocument Implements EnvDTE.TextSelection.Parent
        Get
            Return m_document
        End Get
    End Property

    Public ReadOnly Property AnchorPoint As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.AnchorPoint
        Get
            Return m_anchor
        End Get
    End Property

    Public ReadOnly Property ActivePoint As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.ActivePoint
        Get
            Return m_active
        End Get
    End Property

    Public ReadOnly Property AnchorColumn As Integer Implements EnvDTE.TextSelection.AnchorColumn
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BottomLine As Integer Implements EnvDTE.TextSelection.BottomLine
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property BottomPoint As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.BottomPoint
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CurrentColumn As Integer Implements EnvDTE.TextSelection.CurrentColumn
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property CurrentLine As Integer Implements EnvDTE.TextSelection.CurrentLine
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsEmpty As Boolean Implements EnvDTE.TextSelection.IsEmpty
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsActiveEndGreater As Boolean Implements EnvDTE.TextSelection.IsActiveEndGreater
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property [Text] As String Implements EnvDTE.TextSelection.Text
        Get
            Return m_anchor.GetText(m_active)
        End Get
        Set(value As String)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property TopLine As Integer Implements EnvDTE.TextSelection.TopLine
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TopPoint As EnvDTE.VirtualPoint Implements EnvDTE.TextSelection.TopPoint
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property TextPane As EnvDTE.TextPane Implements EnvDTE.TextSelection.TextPane
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Mode As EnvDTE.vsSelectionMode Implements EnvDTE.TextSelection.Mode
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As EnvDTE.vsSelectionMode)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property TextRanges As EnvDTE.TextRanges Implements EnvDTE.TextSelection.TextRanges
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    ''' <summary>
    ''' Without Extend the selection shrinks to its active point.
    ''' </summary>
    Private Sub CollapseUnless(ByVal extend As Boolean)
        If Not extend Then
            m_anchor.MoveToPoint(m_active)
        End If
    End Sub

End Class
