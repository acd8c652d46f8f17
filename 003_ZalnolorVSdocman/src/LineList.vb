' Holds an ordered list of text lines with 1-based access, and converts between one block of text
' and its lines. FromText and FromTextWithPrefix split text on CRLF, LF or CR. Join rebuilds the
' text with a chosen separator, and ToString uses CRLF. New instances share one empty list until
' their first Add, so creating many empty lists allocates nothing.
Option Explicit On 
Option Strict On

Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text




Friend Class LineList

    Implements IEnumerable(Of String)

    Private _data As List(Of String)
    ''' <summary>
    ''' Shared by every empty instance. Add swaps it for a private list before adding, so this
    ''' shared list stays empty.
    ''' </summary>
    Private Shared emptyData As New List(Of String)()

    Public Sub New()
        _data = emptyData
    End Sub

    Public Sub Add(ByVal line As String)
        If _data.Count = 0 Then
            _data = New List(Of String)()
        End If

        _data.Add(line)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return _data.Count
        End Get
    End Property

    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _data.GetEnumerator()
    End Function

    Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
        Return _data.GetEnumerator()
    End Function

    Public Default ReadOnly Property Item(ByVal lineNumber As Integer) As String
        Get
            ' Line numbers are 1-based: Item(1) returns the first stored line, and Item(0) is out
            ' of range.
            Return _data(lineNumber - 1)
        End Get
    End Property

    Public Sub RemoveAt(ByVal lineToRemove As Integer)
        _data.RemoveAt(lineToRemove - 1)
    End Sub

    Public Overrides Function ToString() As String
        Return Join(vbCrLf)
    End Function

    Public Function Contains(ByVal line As String) As Boolean
        Return _data.Contains(line)
    End Function

    Friend Function Join(ByVal separator As String) As String
        Dim result As New StringBuilder()
        Dim firstLine As Boolean = True

        For Each line As String In Me
            If firstLine Then
                result.Append(line)
                firstLine = False
            Else
                result.Append(separator)
                result.Append(line)
            End If
        Next

        Return result.ToString()
    End Function

    Friend Shared Function FromText(ByVal value As String) As LineList
        Dim result As New LineList()

        If Not String.IsNullOrEmpty(value) Then
            ' CRLF is folded first. Folding LF first would turn "a" CRLF "b" into "a" CR CR "b"
            ' and add an empty line. For example, "a" CRLF "b" LF "c" ends as "a" CR "b" CR "c",
            ' which is three lines.
            value = value.Replace(vbCrLf, vbCr)
            value = value.Replace(vbLf, vbCr)

            ' A trailing line break yields a trailing empty line. Null or empty input yields zero
            ' lines.
            For Each line As String In Split(value, vbCr)
                result.Add(line)
            Next
        End If

        Return result
    End Function

    Friend Shared Function FromTextWithPrefix(ByVal value As String, ByVal prefix As String) As LineList
        Dim result As New LineList()

        If Not String.IsNullOrEmpty(value) Then
            value = value.Replace(vbCrLf, vbCr)
            value = value.Replace(vbLf, vbCr)

            For Each line As String In Split(value, vbCr)
                ' The prefix goes on every line, including an empty trailing line left by a final
                ' line break.
                result.Add(prefix + line)
            Next
        End If

        Return result
    End Function

    Friend Shared Function [From](ByVal value As IEnumerable(Of String)) As LineList
        ' An existing LineList is returned as it is, not copied, so later changes through the
        ' result also show in the argument.
        Dim result As LineList = TryCast(value, LineList)

        If result Is Nothing Then
            result = New LineList()

            For Each line As String In value
                result.Add(line)
            Next
        End If

        Return result
    End Function
End Class
