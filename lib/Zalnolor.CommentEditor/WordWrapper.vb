''' <summary>How the lines to wrap are to be read.</summary>
Public Enum CommentStyle
    ''' <summary>Plain text: any space is a break point.</summary>
    Plain = 0
    ''' <summary>XML comment text: no break inside a tag, no wrapping inside &lt;code&gt;.</summary>
    Xml = 2
End Enum

''' <summary>Breaks comment lines that are longer than a given length.</summary>
Public Class WordWrapper

    ''' <summary>
    ''' Breaks every line longer than wrapLength at the last space that keeps it within the
    ''' length, or at the first space after it when a word is longer. Continuation lines keep the
    ''' line's indentation. Shorter lines are not joined.
    ''' </summary>
    Public Function MakeWordWrapping(ByVal lines As StringCollection, ByVal wrapLength As Integer, _
                                     ByVal style As CommentStyle) As StringCollection
        Dim result As New StringCollection()
        Dim inCode As Boolean = False
        For Each line As String In lines
            Dim keep As Boolean = False
            If style = CommentStyle.Xml Then
                Dim codeStart As Integer = line.LastIndexOf("<code", StringComparison.OrdinalIgnoreCase)
                Dim codeEnd As Integer = line.LastIndexOf("</code>", StringComparison.OrdinalIgnoreCase)
                keep = inCode OrElse codeStart >= 0
                If codeStart >= 0 OrElse codeEnd >= 0 Then inCode = codeStart > codeEnd
            End If
            Dim indent As String = line.Substring(0, line.Length - line.TrimStart().Length)
            If Not keep AndAlso line.Length > wrapLength Then line = line.TrimEnd()
            Do While Not keep AndAlso line.Length > wrapLength
                Dim breakAt As Integer = FindBreak(line, wrapLength, indent.Length, style)
                If breakAt < 0 Then Exit Do
                result.Add(line.Substring(0, breakAt).TrimEnd())
                line = indent & line.Substring(breakAt + 1).TrimStart()
            Loop
            result.Add(line)
        Next
        Return result
    End Function

    ''' <summary>The index of the space to break at, or -1 when the line has none.</summary>
    Private Shared Function FindBreak(ByVal line As String, ByVal wrapLength As Integer, ByVal start As Integer, _
                                      ByVal style As CommentStyle) As Integer
        Dim found As Integer = -1
        Dim inTag As Boolean = False
        For i As Integer = start To line.Length - 1
            Dim c As Char = line(i)
            If style = CommentStyle.Xml AndAlso c = "<"c Then inTag = True
            If style = CommentStyle.Xml AndAlso c = ">"c Then inTag = False
            If c = " "c AndAlso Not inTag AndAlso i > start Then
                If i <= wrapLength OrElse found < 0 Then found = i
                If i >= wrapLength Then Exit For
            End If
        Next
        Return found
    End Function

End Class
