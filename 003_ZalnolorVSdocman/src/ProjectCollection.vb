''' <summary>
''' Holds EnvDTE.Project objects in a Visual Basic Collection, so positions start at 1 and string
''' keys are optional. Callers add projects, read them by position or key, and walk them with For
''' Each through ProjectEnumerator, which steps through the same Item(index) accessor.
''' </summary>
Friend Class ProjectCollection
    Implements System.Collections.IEnumerable

    Private roProjectList As New Collection

    ''' <summary>
    ''' A Nothing key stores the project without a key; a key already present makes Collection.Add
    ''' throw. before and after place the new item relative to an existing one.
    ''' </summary>
    Public Sub Add(ByVal project As EnvDTE.Project, Optional ByVal key As String = Nothing, Optional ByVal before As Object = Nothing, Optional ByVal after As Object = Nothing)
        roProjectList.Add(project, key, before, after)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return roProjectList.Count()
        End Get
    End Property

    ''' <summary>
    ''' Untyped enumeration goes straight to the Collection's own enumerator.
    ''' </summary>
    Private Function GetEnumeratorBase() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return roProjectList.GetEnumerator()
    End Function

    Public Function GetEnumerator() As ProjectEnumerator
        Return New ProjectEnumerator(Me)
    End Function

    ''' <summary>
    ''' index runs from 1 to Count, as in the underlying Collection.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As EnvDTE.Project
        Get
            Return CType(roProjectList.Item(index), EnvDTE.Project)
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal key As String) As EnvDTE.Project
        Get
            Return CType(roProjectList.Item(key), EnvDTE.Project)
        End Get
    End Property

    Public Sub Remove(ByVal key As String)
        roProjectList.Remove(key)
    End Sub

    Public Sub RemoveAt(ByVal index As Integer)
        ' An Integer argument selects the Collection's remove-by-position overload, also 1-based.
        roProjectList.Remove(index)
    End Sub

    Public Overrides Function ToString() As String
        Return roProjectList.ToString()
    End Function

    'inner enumerator class 
    Public Class ProjectEnumerator

        Implements System.Collections.IEnumerator

        ''' <summary>
        ''' idx 0 means before the first item; MoveNext raises it to 1 before Current is first read,
        ''' matching the 1-based Item.
        ''' </summary>
        Dim idx As Integer = 0
        Dim list As ProjectCollection

        Sub New(ByVal Projects As ProjectCollection)
            list = Projects
        End Sub

        Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            ' Count is read on every call, so with 3 projects MoveNext returns True three times
            ' (idx 1, 2, 3) and then False.
            If idx < list.Count Then
                idx += 1
                Return True
            End If
            Return False
        End Function

        Sub Reset() Implements System.Collections.IEnumerator.Reset
            idx = 0
        End Sub

        Private ReadOnly Property CurrentObject() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public ReadOnly Property Current() As EnvDTE.Project
            Get
                ' Reading Current before MoveNext or after Reset asks for position 0, which the
                ' Collection rejects.
                Return list(idx)
            End Get
        End Property
    End Class

End Class
