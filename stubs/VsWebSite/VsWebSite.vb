' Stand-in for Visual Studio's web-site project types (VsWebSite interop) that the add-in names,
' which no package registry serves. Only the members the add-in calls are declared. No project
' here is a web site, so nothing implements them.
Namespace Global.VsWebSite

    ''' <summary>
    ''' The automation object (Project.Object) of a web-site project.
    ''' </summary>
    Public Interface VSWebSite
        ReadOnly Property References As IEnumerable
        ReadOnly Property URL As String
    End Interface

    Public Interface AssemblyReference
        ReadOnly Property Name As String
        ReadOnly Property FullPath As String
        ReadOnly Property StrongName As String
        ReadOnly Property ReferencedProject As EnvDTE.Project
    End Interface

    ''' <summary>
    ''' The automation object (ProjectItem.Object) of an item of a web-site project.
    ''' </summary>
    Public Interface VSWebProjectItem
        Sub Load()
        Sub Unload()
        Sub WaitUntilReady()
        ReadOnly Property RelatedFiles As EnvDTE.ProjectItems
    End Interface

End Namespace
