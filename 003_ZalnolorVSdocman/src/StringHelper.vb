Option Explicit On 
Option Strict On

Imports System.Text

Friend Class StringHelper

#Region "ToStringOrNothing"

  'Converts a command line argument to a compatible string to perform WriteLine on it.
  Friend Shared Function ToStringOrNothing(ByVal arg As Object) As String
    ' Returns the literal "Nothing" both for a null argument and when ToString throws.
    Try
      If arg Is Nothing Then
        Return "Nothing"
      Else
        Return arg.ToString
      End If
    Catch
      Return "Nothing"
    End Try

  End Function

#End Region

#Region "CollapseWhitespace"

  ''' <summary>
  ''' Each run of whitespace, including tabs and line breaks, becomes one space. Leading and
  ''' trailing runs are kept as one space. Example: " a\t\n b" gives " a b".
  ''' </summary>
  Friend Shared Function CollapseWhitespace(ByVal str As String) As String
    'It is a faster method than regex.
    Dim sb As New StringBuilder
    Dim c As Char
    Dim LastChar As Char = "x"c

    For i As Integer = 0 To str.Length - 1
      c = str.Chars(i)
      If Char.IsWhiteSpace(c) Then
        If LastChar = " "c Then
          'to remove excessive whitespaces
        Else
          sb.Append(" "c)
        End If
        LastChar = " "c
      Else
        sb.Append(c)
        LastChar = c
      End If
    Next

    Return sb.ToString
  End Function

#End Region

#Region "TrimLeadingBlanks"
  Friend Shared Function TrimLeadingBlanks(ByVal str As String) As String
    Try
      ' Only spaces and tabs are removed. A null string yields an empty string.
      Return str.TrimStart(New Char() {" "c, ControlChars.Tab})
    Catch
      Return String.Empty
    End Try
  End Function
#End Region


#Region "Quote handling"

  ''' <summary>
  ''' Positions are 1-based. Returns the first position of SubString outside quoted text, or 0
  ''' when none is found or on error. Example: searching "," in a "x,y" , gives 9.
  ''' </summary>
  Friend Shared Function IndexOfOutsideQuotes(ByVal Buffer As String, ByVal SubString As String, _
                              Optional ByVal Start As Integer = 1) As Integer

    Dim subLength As Integer = SubString.Length

    Dim idx As Integer = Start

    Dim RetVal As Integer = 0

    Try
      For idx = Start To Buffer.Length
        'Firstly test the substring on not-quote character because it is much faster.
        If Mid(Buffer, idx, subLength).Equals(SubString) Then
          GoTo IndexFound
        ElseIf Buffer.Chars(idx - 1) = ControlChars.Quote Then
          Dim Prv As Integer = idx
          idx = FindClosingQuote(Buffer, idx)
          If idx = 0 Then
            idx = Prv + 1
          End If
        End If
      Next
      GoTo notFound


IndexFound:
      RetVal = idx

    Catch
      RetVal = 0
    End Try

notFound:
    Return RetVal
  End Function

  ''' <summary>
  ''' Candidates are tried in array order at each position, so the first one listed wins a tie.
  ''' Result is set only on a match.
  ''' </summary>
  Friend Shared Function IndexOfAnyOutsideQuotes(ByVal Buffer As String, ByVal SubstringArray() As String, _
                              ByRef Result As String, Optional ByVal Start As Integer = 1) As Integer
    Dim idx As Integer = Start

    Dim RetVal As Integer = 0
    Try
      For idx = Start To Buffer.Length
        For Each CandString As String In SubstringArray
          Dim subLength As Integer = CandString.Length
          'Firstly test the substring on not-quote character because it is much faster.
          If Mid(Buffer, idx, subLength).Equals(CandString) Then
            Result = CandString
            GoTo IndexFound
          End If
        Next

        If Buffer.Chars(idx - 1) = ControlChars.Quote Then
          'Its a quote, test if its end.
          Dim Prv As Integer = idx
          idx = FindClosingQuote(Buffer, idx)
          If idx = 0 Then
            idx = Prv + 1
          End If
        End If
      Next

      GoTo notFound

IndexFound:
      RetVal = idx
    Catch
      RetVal = 0
    End Try

notFound:
    Return RetVal

  End Function

  ''' <summary>
  ''' A doubled quote is an escaped quote inside the literal. Returns the 1-based position of the
  ''' closing quote, or 0 if the literal is unterminated. Example: for "a""b" starting at 1 it
  ''' returns 6.
  ''' </summary>
  Friend Shared Function FindClosingQuote(ByVal Buffer As String, ByVal indexOfFirstQuote As Integer) As Integer
    Dim idx As Integer

    For idx = indexOfFirstQuote + 1 To Buffer.Length
      If Mid(Buffer, idx, 2).Equals("""""") Then
        'It is an escape sequence, pass the second quote.
        idx += 1
      ElseIf Buffer.Chars(idx - 1) = ControlChars.Quote Then
        GoTo EndOfQuotePart
      End If
    Next

    Return 0

EndOfQuotePart:
    Return idx
  End Function

  ''' <summary>
  ''' Scans backward from Start, or from the end when Start is out of range. A match may extend
  ''' past Start.
  ''' </summary>
  Friend Shared Function LastIndexOfAnyOutsideQuotes(ByVal Buffer As String, ByVal SubstringArray() As String, _
                                       ByRef Result As String, Optional ByVal Start As Integer = -1) As Integer
    Dim idx As Integer

    If Start > 0 And Start <= Buffer.Length Then
      idx = Start
    Else
      idx = Buffer.Length
    End If

    Dim RetVal As Integer = 0

    Try
      While idx > 0
        For Each CandString As String In SubstringArray
          Dim subLength As Integer = CandString.Length
          'Firstly test substrings on not-quote character because it is much faster.
          If Mid(Buffer, idx, subLength).Equals(CandString) Then
            Result = CandString
            GoTo IndexFound
          End If
        Next

        If Buffer.Chars(idx - 1) = ControlChars.Quote Then
          'Its a quote, test if quote starts.
          Dim Prv As Integer = idx
          idx = FindOpeningQuote(Buffer, idx)
          If idx = 0 Then
            idx = Prv - 1
          End If
        End If

        idx -= 1
      End While

      Exit Try

IndexFound:
      RetVal = idx

    Catch
      RetVal = 0
    End Try

    Return RetVal

  End Function

  ''' <summary>
  ''' Two adjacent quotes are taken as an escaped quote and passed over. Returns 0 if no opening
  ''' quote is found.
  ''' </summary>
  Friend Shared Function FindOpeningQuote(ByVal Buffer As String, ByVal indexOfFirstQuote As Integer) As Integer

    Dim IndexPos As Integer

    For IndexPos = indexOfFirstQuote - 1 To 1 Step -1
      If Buffer.Chars(IndexPos - 1) = ControlChars.Quote Then
        If IndexPos > 1 AndAlso Buffer.Chars(IndexPos - 2) = ControlChars.Quote Then
          IndexPos -= 1
        Else
          'Its a quote start.
          GoTo EndOfQuotePart
        End If
      End If
    Next

    'Quote start not found.

    Return 0

EndOfQuotePart:
    Return IndexPos
  End Function

#Region "FindTopLevelChar"

  ''' <summary>
  ''' Start is 0-based and lies just after an opening brace, so depth begins at 1. Returns the
  ''' 0-based index of the matching closing brace, or -1. Example: "(a(b)c)d" from 1 gives 6.
  ''' </summary>
  Friend Shared Function FindTopLevelChar(ByVal s As String, ByVal Start As Integer, _
    ByVal OpeningBrace As Char, ByVal ClosingBrace As Char) As Integer

    Dim nestingDepth As Integer = 1

    If Start < s.Length Then

      Dim RetVal As Integer
      Dim charIndex As Integer = Start

      Do
        RetVal = -1
        Select Case s(charIndex)
          Case ClosingBrace
            RetVal = charIndex
            nestingDepth -= 1
          Case OpeningBrace
            nestingDepth += 1
          Case ControlChars.Quote
            ' s is indexed from 0 here, but FindClosingQuote counts from 1, so the opening quote
            ' is at charIndex + 1. Its result minus 1 is the 0-based index of the closing quote.
            Dim IndexOfTheQuoteEnd As Integer = FindClosingQuote(s, charIndex + 1)
            If IndexOfTheQuoteEnd > 0 Then
              charIndex = IndexOfTheQuoteEnd - 1
            End If
        End Select

        charIndex += 1
      Loop While nestingDepth > 0 And charIndex < s.Length

      If nestingDepth > 0 Then
        'The end of the code part was not found.
        RetVal = -1
      End If

      Return RetVal
    End If

    'No end of the code part found, return -1
    Return -1
  End Function

#End Region

#End Region


End Class
