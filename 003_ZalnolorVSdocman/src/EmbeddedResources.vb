Imports System.Reflection

''' <summary>
''' Access to resources embedded in this assembly.
''' </summary>
Friend Class EmbeddedResources

    ''' <summary>
    ''' Opens an embedded resource.
    ''' </summary>
    ''' <param name="name">Full or short name of the resource.</param>
    Public Shared Function OpenResource(name As String) As IO.Stream
        ' Returns Nothing when no resource name matches.
        name = ResolveResourceName(name)
        Return Assembly.GetExecutingAssembly().GetManifestResourceStream(name)
    End Function

    ''' <summary>
    ''' Gets the names of all embedded resources.
    ''' </summary>
    Public Shared Function GetResourceNames() As String()
        Return Assembly.GetExecutingAssembly().GetManifestResourceNames()
    End Function

    ''' <summary>
    ''' Finds the full name of an embedded resource.
    ''' </summary>
    ''' <param name="name">Full or short name of the resource.</param>
    Public Shared Function ResolveResourceName(name As String) As String
        ' Lookup order is the exact name, then the namespace-qualified name, then the first
        ' manifest name ending in "." plus name. If none match, the name comes back unchanged.
        Dim names As New List(Of String)(GetResourceNames())
        If names.Contains(name) Then
            Return name
        End If
        Dim fullName As String = GetType(EmbeddedResources).Namespace & "." & name
        If Not names.Contains(fullName) Then
            ' The leading dot means "prefs.xml" matches "Properties.prefs.xml" but not
            ' "myprefs.xml".
            fullName = "." & name
            For Each resName As String In names
                If resName.EndsWith(fullName) Then
                    Return resName
                End If
            Next
            Return name
        End If
        Return fullName
    End Function

End Class
