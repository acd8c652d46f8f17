' Indexes one path resolver per code file, keyed by the file's path relative to its containing
' project. AddProjectItem builds the resolver for the file's language and stores it. The
' ProjectItem indexer recomputes the same key for lookup, so both must go through the same
' DteProjectHelper path calls. Enumeration yields the stored resolvers in dictionary order.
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

Friend Class FileCodeModelCollection
    Implements IEnumerable(Of IPathResolver)

#Region " Private variables "

    Private _items As Dictionary(Of String, IPathResolver)

#End Region

#Region " Constructor "

    Public Sub New()
        Me._items = New Dictionary(Of String, IPathResolver)
    End Sub

#End Region

#Region " Public accessor methods "

    Public Sub AddProjectItem(ByVal projItem As EnvDTE.ProjectItem)
        ' Items without a code model are first loaded and awaited as web site items. If that
        ' fails, the Language read below throws to the caller.
        If projItem.FileCodeModel Is Nothing Then
            Try
                CType(projItem.Object, VSWebProjectItem).Load()
                CType(projItem.Object, VSWebProjectItem).WaitUntilReady()
            Catch
            End Try
        End If
        Dim projectPath As String = DteProjectHelper.GetContainingProjectPath(projItem)
        ' Only VB and C# files are added: VB with ProjectImportResolver and C# with
        ' CodeImportResolver. Other languages are ignored.
        Select Case projItem.FileCodeModel.Language
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageVB
                Dim codeModel As IPathResolver
                Try
                    codeModel = New ProjectImportResolver(projItem)
                    ' A duplicate path makes Dictionary.Add throw, and the Catch drops the new
                    ' resolver, so the first one added for a file is kept.
                    Me.Add(codeModel, DteProjectHelper.GetProjectItemRelativePath(projItem, projectPath))
                Catch
                End Try
            Case EnvDTE.CodeModelLanguageConstants.vsCMLanguageCSharp
                Dim codeModel As IPathResolver
                Try
                    codeModel = New CodeImportResolver(projItem)
                    Me.Add(codeModel, DteProjectHelper.GetProjectItemRelativePath(projItem, projectPath))
                Catch
                End Try

        End Select
    End Sub

    Default Public ReadOnly Property Item(ByVal projItem As ProjectItem) As IPathResolver
        Get
            Dim projectPath As String = DteProjectHelper.GetContainingProjectPath(projItem)
            ' Throws KeyNotFoundException when no resolver was stored under this item's relative
            ' path.
            Return Me(DteProjectHelper.GetProjectItemRelativePath(projItem, projectPath))
        End Get
    End Property

    Public Sub Add(ByVal item As IPathResolver, ByVal key As String)
        ' Throws when the key is already present.
        Me._items.Add(key, item)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Me._items.Count
        End Get
    End Property

    Private Function IEnumerable_GetEnumerator() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of IPathResolver) Implements System.Collections.Generic.IEnumerable(Of IPathResolver).GetEnumerator
        Return Me._items.Values.GetEnumerator
    End Function

#End Region

#Region " Public methods mapped to the internal dictionary "

    Default Public ReadOnly Property Item(ByVal key As String) As IPathResolver
        Get
            Return Me._items.Item(key)
        End Get
    End Property

    Public Function TryGetValue(ByVal key As String, ByRef result As IPathResolver) As Boolean
        Return Me._items.TryGetValue(key, result)
    End Function

    Public Function Contains(ByVal key As String) As Boolean
        Return Me._items.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Returns True when the key existed. A missing key is no error.
    ''' </summary>
    Public Function Remove(ByVal key As String) As Boolean
        Return Me._items.Remove(key)
    End Function

#End Region

#Region " Debug "

    Public Overrides Function ToString() As String
        Return ToString(1, 10)
    End Function

    Public Overloads Function ToString(ByVal startIndex As Integer, ByVal length As Integer) As String
        Dim sb As New StringBuilder("IVsFileCodeModelCollection (")
        sb.Append(Me._items.Count)
        sb.Append(" items)")

        Dim i As Integer = 1
        For Each resolver As IPathResolver In Me._items.Values
            ' Positions are 1-based over dictionary order. ToString(3, 2) lists items 3 and 4, and
            ' the default lists the first ten.
            If (i >= startIndex) And (i < (startIndex + length)) Then
                sb.Append(vbCrLf)
                sb.Append("(")
                sb.Append(i.ToString())
                sb.Append(") ")
                Try
                    ' A name that cannot be read leaves only the "(n) " prefix on that line.
                    sb.Append(resolver.ProjectItem.Name)
                Catch
                End Try
            End If
            i += 1
        Next resolver

        Return sb.ToString()
    End Function

#End Region

End Class
