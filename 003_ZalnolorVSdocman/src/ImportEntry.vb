' Holds alias-and-value pairs in a dictionary under caller-chosen keys, with lookup, removal and
' enumeration passed straight to the dictionary. ImportEntry is the stored pair and prints as
' "alias = value", which the collection's debug ToString uses for each listed entry.
Option Explicit On
Option Strict On

Imports System.Collections
Imports System.Collections.Generic
Imports System.Text
Imports EnvDTE
Imports VSLangProj

Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports VsWebSite
Imports Zalnolor.Controls
Imports Zalnolor.VSdocman.Settings

' Collection of Imports statements.
Friend Class ImportCollection
    Implements IEnumerable(Of ImportEntry)

#Region " Private variables "

    ''' <summary>
    ''' Keys are chosen by the caller of Add and need not match AliasName.
    ''' </summary>
    Private _items As Dictionary(Of String, ImportEntry)

#End Region

#Region " Constructor "

    Public Sub New()
        Me._items = New Dictionary(Of String, ImportEntry)
    End Sub

#End Region

#Region " Public accessor methods "

    Public Shadows Sub Add(ByVal element As ImportEntry, ByVal key As String)
        ' Dictionary.Add throws on a key that is already present, so a duplicate is never silently
        ' replaced.
        Me._items.Add(key, element)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Me._items.Count
        End Get
    End Property

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Function GetEnumerator() As IEnumerator(Of ImportEntry) Implements IEnumerable(Of ImportEntry).GetEnumerator
        ' Enumerates the stored entries in the dictionary's own order, not sorted by key.
        Return Me._items.Values.GetEnumerator
    End Function

#End Region

#Region " Public methods mapped to the internal dictionary "

    Default Public ReadOnly Property Item(ByVal key As String) As ImportEntry
        Get
            Return Me._items.Item(key)
        End Get
    End Property

    Public Function TryGetValue(ByVal key As String, ByRef result As ImportEntry) As Boolean
        Return Me._items.TryGetValue(key, result)
    End Function

    Public Function Contains(ByVal key As String) As Boolean
        Return Me._items.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Returns True when the key was present and removed.
    ''' </summary>
    Public Shadows Function Remove(ByVal key As String) As Boolean
        Return Me._items.Remove(key)
    End Function

#End Region

#Region " Debug "

    Public Overrides Function ToString() As String
        Return ToString(1, 10)
    End Function

    Public Overloads Function ToString(ByVal startIndex As Integer, ByVal length As Integer) As String
        Dim sb As New StringBuilder("ImportCollection (")
        sb.Append(Me._items.Count)
        sb.Append(" items)")

        Dim i As Integer = 1
        For Each entry As ImportEntry In Me._items.Values
            ' A 1-based window over that order. With the defaults, entries 1 to 10 are listed
            ' after the count line.
            If (i >= startIndex) And (i < (startIndex + length)) Then
                sb.Append(vbCrLf)
                sb.Append("(")
                sb.Append(i.ToString())
                sb.Append(") ")
                Try
                    sb.Append(entry.ToString)
                Catch
                End Try
            End If
            i += 1
        Next

        Return sb.ToString()
    End Function

#End Region

End Class

Friend Class ImportEntry

    Public AliasName As String
    Public Value As String

    Public Sub New()
        Me.AliasName = String.Empty
        Me.Value = String.Empty
    End Sub

    Public Sub New(newAliasName As String, newValue As String)
        ' The fields are set to empty first and then overwritten, so a Nothing argument leaves
        ' that field Nothing rather than empty.
        Me.AliasName = String.Empty
        Me.Value = String.Empty
        Me.AliasName = newAliasName
        Me.Value = newValue
    End Sub

    Public Overrides Function ToString() As String
        ' An entry with alias "X" and value "N.Y" prints as "X = N.Y".
        Return Me.AliasName + " = " + Me.Value
    End Function

End Class
