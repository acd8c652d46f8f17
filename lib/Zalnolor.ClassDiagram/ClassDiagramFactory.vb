Imports EnvDTE

''' <summary>
''' Creates the class diagrams of the projects open in Visual Studio.
''' </summary>
Public NotInheritable Class ClassDiagramFactory

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Reads a class diagram file (.cd) and draws the types it lists, each with the members that
    ''' the project's code model gives it.
    ''' </summary>
    ''' <param name="dte">The Visual Studio instance that has the project open.</param>
    ''' <param name="diagramPath">The full path of the class diagram file.</param>
    ''' <param name="projectPath">The full path of the project file whose code holds the types.</param>
    ''' <returns>The drawn diagram. Types that the project lacks are listed in its ErrorText.</returns>
    Public Shared Function GetClassDiagram(ByVal dte As DTE, ByVal diagramPath As String, ByVal projectPath As String) As ClassDiagram
        Dim types As New Dictionary(Of String, CodeType)
        For Each project As Project In dte.Solution.Projects
            If String.Equals(project.FullName, projectPath, StringComparison.OrdinalIgnoreCase) Then
                CollectTypes(project.ProjectItems, types)
            End If
        Next
        Return New ClassDiagram(diagramPath, types)
    End Function

    Private Shared Sub CollectTypes(ByVal items As ProjectItems, ByVal types As Dictionary(Of String, CodeType))
        If items Is Nothing Then Return
        For Each item As ProjectItem In items
            ' Items without code (folders, resources) have no code model or fail to give one.
            Try
                If item.FileCodeModel IsNot Nothing Then CollectTypes(item.FileCodeModel.CodeElements, types)
            Catch
            End Try
            CollectTypes(item.ProjectItems, types)
        Next
    End Sub

    Private Shared Sub CollectTypes(ByVal elements As CodeElements, ByVal types As Dictionary(Of String, CodeType))
        For Each element As CodeElement In elements
            If TypeOf element Is CodeNamespace Then
                CollectTypes(DirectCast(element, CodeNamespace).Members, types)
            ElseIf TypeOf element Is CodeType Then
                Dim type As CodeType = DirectCast(element, CodeType)
                types(type.FullName) = type
                CollectTypes(type.Members, types)
            End If
        Next
    End Sub

End Class
