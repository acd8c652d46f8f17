Imports VSLangProj
Imports [VsWebSite]
''' <summary>
''' Shared helpers over the EnvDTE automation model. Most members catch COM and automation
''' exceptions and return Nothing, an empty string, False or a partial result instead, so callers
''' must check for those values.
''' </summary>
Public Class DteProjectHelper

#Region "Helpers for project kind"

    Private Const VSProjectKindAspNetRelFiles As String = "{E24C65DC-7377-472b-9ABA-BC803B73C61A}"
    Private Const VSProjectKindCPS As String = "{D954291E-2A0B-460D-934E-DC6B0785DB48}"

    ''' <summary>
    ''' Cache for IsWebSiteProject, keyed by project FullName. Entries are never removed here, so a
    ''' project keeps its first answer for as long as this class is loaded.
    ''' </summary>
    Private Shared IsWebApplicationDic As New Dictionary(Of String, Boolean)

    ''' <summary>
    ''' True while GetFileCodeModel searches the solution projects for a CPS item, so that nested
    ''' lookups do not start the same search again.
    ''' </summary>
    Private Shared searchingCpsItems As Boolean = False

    ''' <summary>
    ''' Returns true if the project's kind is the relative-files (web site) project kind
    ''' </summary>
    Friend Shared Function IsSolutionFolder(ByVal project As EnvDTE.Project) As Boolean
        Return project.Kind = VSProjectKindAspNetRelFiles
    End Function

#End Region

    ''' <summary>
    ''' Returns active project or Nothing
    ''' </summary>
    Friend Shared Function GetActiveProject(ByVal dte As EnvDTE.DTE) As EnvDTE.Project
        Dim op As EnvDTE.Project = Nothing

        Try
            Dim prjs As System.Array
            Try
                prjs = CType(dte.ActiveSolutionProjects, System.Array)
            Catch
                prjs = Nothing
            End Try

            ' ActiveSolutionProjects can throw or yield nothing. The active document's project is
            ' used then, and with no active document the outer catch returns Nothing.
            If prjs Is Nothing Then
                op = dte.ActiveDocument.ProjectItem.ContainingProject
            ElseIf prjs.GetLength(0) > 0 Then
                ' With several projects selected, the project of the active document is chosen.
                If prjs.GetLength(0) > 1 Then
                    op = dte.ActiveDocument.ProjectItem.ContainingProject
                Else
                    op = CType(prjs.GetValue(0), EnvDTE.Project)
                End If
            End If

            If Not IsValidProject(op) Then op = Nothing

        Catch
        End Try
        Return op
    End Function

    ''' <summary>
    ''' Returns a list containing all solution projects
    ''' </summary>
    Friend Shared Function GetAllProjects(ByVal dte As EnvDTE.DTE) As ProjectCollection


        ' Our return value
        Dim projects As New ProjectCollection

        ' An exception stops the loop and returns the projects collected so far.
        Try
            ' DTE collections are 1-based, hence the loop from 1 to Count.
            Dim p As Integer

            ' For each project in the solution...
            For p = 1 To dte.Solution.Projects.Count

                ' Get the reference to the project
                Dim project As EnvDTE.Project = dte.Solution.Projects.Item(p)

                ' Solution folders are not valid projects themselves, so their contents are
                ' searched recursively.
                If IsValidProject(project) Then
                    projects.Add(project)
                ElseIf project.Kind = EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder Then
                    ' Solution folder: add the projects it contains
                    AddSolutionFolderProjects(project, projects)
                End If


            Next

        Catch
        End Try

        Return projects

    End Function

    ''' <summary>
    ''' Adds the valid projects contained in the given solution folder and its nested folders
    ''' </summary>
    Private Shared Sub AddSolutionFolderProjects(ByVal project As EnvDTE.Project, ByVal projects As ProjectCollection)

        Try
            Dim f As Integer

            ' For each project item...
            For f = 1 To project.ProjectItems.Count

                ' Get the reference to the project
                Dim sub_project As EnvDTE.Project = project.ProjectItems.Item(f).SubProject
                ' Items that are not projects have no SubProject and are skipped.
                If Not sub_project Is Nothing Then
                    If IsValidProject(sub_project) Then
                        projects.Add(sub_project)
                    ElseIf sub_project.Kind = EnvDTE80.ProjectKinds.vsProjectKindSolutionFolder Then
                        ' Nested solution folder
                        AddSolutionFolderProjects(sub_project, projects)
                    End If
                End If
            Next

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Returns whether the project represented by the given EnvDTE.Project object is a valid
    ''' </summary>
    Private Shared Function IsValidProject(ByVal project As EnvDTE.Project) As Boolean
        Dim projKind As String
        Try
            ' The GUID string comes back upper-cased, so each constant is upper-cased before the
            ' test. Contains is used because the aggregate string can list several GUIDs.
            projKind = GetProjectTypeGuids(project)

            Dim result As Boolean

            ' VB project
            result = projKind.Contains("{F184B08F-C81C-45F6-A57F-5ABD9991F28F}".ToUpper)
            If result Then Return True

            result = projKind.Contains("{13B7A3EE-4614-11D3-9BC7-00C04F79DE25}".ToUpper)
            If result Then Return True

            ' C# project
            result = projKind.Contains("{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}".ToUpper)
            If result Then Return True

            ' Relative-files web site project
            result = projKind.Contains(VSProjectKindAspNetRelFiles.ToUpper)
            If result Then Return True

            ' Projects stored in .vbdproj or .csdproj files
            result = (project.FullName.ToLower.EndsWith(".vbdproj") Or project.FullName.ToLower.EndsWith(".csdproj"))
            If result Then Return True

        Catch
            ' Any failure while reading the kind or FullName counts as not valid.
            Return False
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Returns the project's type GUIDs in upper case. It uses the aggregate GUID list from the
    ''' hierarchy when available, otherwise project.Kind. Starting from an empty string means the
    ''' fallback applies both when a service call throws and when it fails by HRESULT.
    ''' </summary>
    Friend Shared Function GetProjectTypeGuids(ByVal project As EnvDTE.Project) As String
        Dim result As String = ""
        Try

            Dim uiHierarchy As Microsoft.VisualStudio.Shell.Interop.IVsHierarchy = Nothing



            Dim sln As Microsoft.VisualStudio.Shell.Interop.IVsSolution
            '1) Get the project's hierarchy object from the project object using the Solution object
            Dim sp As IServiceProvider = New Microsoft.VisualStudio.Shell.ServiceProvider(DirectCast(project.DTE, Microsoft.VisualStudio.OLE.Interop.IServiceProvider))


            Dim uisln As Object = sp.GetService(GetType(Microsoft.VisualStudio.Shell.Interop.SVsSolution))


            sln = CType(uisln, Microsoft.VisualStudio.Shell.Interop.IVsSolution)
            '2) Using the hierarchy object and Interop code, get the AggregateProjectTypeGuids property and cast the lpwstr value as a BSTR.
            Dim hr As Integer = sln.GetProjectOfUniqueName(project.UniqueName, uiHierarchy)


            ' A non-zero HRESULT means the hierarchy was not found. Exit Try leaves result empty,
            ' so project.Kind is used.
            If Not hr = 0 Then
                Exit Try
            End If

            ' The cast throws for hierarchies that do not implement IVsAggregatableProject, and
            ' the catch then leads to the project.Kind fallback.
            Dim aggregate As Microsoft.VisualStudio.Shell.Interop.IVsAggregatableProject = CType(uiHierarchy, Microsoft.VisualStudio.Shell.Interop.IVsAggregatableProject)

            hr = aggregate.GetAggregateProjectTypeGuids(result)

        Catch
        End Try
        If result.Length = 0 Then
            result = project.Kind
        End If
        Return result.ToUpper
    End Function

    ''' <summary>
    ''' Returns the last folder name of the specified path
    ''' </summary>
    Friend Shared Function GetFolderName(ByVal path As String) As String
        Dim result As String
        Try
            ' Only one trailing separator is removed. Example: "C:\a\b\" gives "b", but "C:\a\b\\"
            ' gives "".
            If path.EndsWith("\") Then
                path = path.Substring(0, path.Length - 1)
            ElseIf path.EndsWith("/") Then
                path = path.Substring(0, path.Length - 1)
            End If

            ' A backslash takes precedence, and "/" is searched only when there is none. Example:
            ' "a\b/c" gives "b/c".
            Dim i As Integer = path.LastIndexOf("\"c)
            If i = -1 Then
                i = path.LastIndexOf("/"c)
            End If

            If i <> -1 Then
                Return path.Substring(i + 1)
            End If

            result = path
        Catch
            result = path
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds the item path relative to the folder of the project file. Example: project
    ''' "C:\P\App.vbproj" and item "C:\P\Forms\Main.vb" give "Forms\Main.vb". The prefix test
    ''' ignores case, but the result keeps the original case.
    ''' </summary>
    Friend Shared Function GetProjectItemRelativePath(ByVal projectItem As EnvDTE.ProjectItem, ByVal projectFullPath As String) As String

        Dim vtpFullPath As String = Nothing

        Dim relativePath As String

        Try
            Dim origPath As String = projectItem.FileNames(0)

            Dim origfullpath As String = projectFullPath
            Dim i As Integer = projectFullPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
            If i >= 0 Then
                projectFullPath = projectFullPath.Substring(0, i)
            End If

            ' convert full path to lower for altering 
            projectFullPath = projectFullPath.ToLower()

            ' if the item is in the root dir
            If origPath.ToLower().StartsWith(projectFullPath) Then
                ' begining with root dir, get only relative path
                vtpFullPath = origPath.Substring(projectFullPath.Length + 1)
            Else ' if the item is in some subfolder, do recourse call
                ' The item's file lies outside the project folder, so its path is built from the
                ' parent item's path. If the parent is not a ProjectItem, the cast throws and the
                ' catch applies.
                Dim containerprojectitem As EnvDTE.ProjectItem = CType(projectItem.Collection.Parent, EnvDTE.ProjectItem)
                If containerprojectitem.FileNames(0).ToLower().StartsWith(projectFullPath) Then ' if parent is already in the root dir
                    vtpFullPath = containerprojectitem.FileNames(0).Substring(projectFullPath.Length + 1)
                    ' The name is appended without a separator, so this relies on the parent's
                    ' path ending in one.
                    vtpFullPath = vtpFullPath & projectItem.Name
                Else ' parent is in some subfolder aswell
                    ' Recursion climbs the parents until one lies under the project folder. The
                    ' parent's relative path is cut after its last separator, and this item's name
                    ' is appended.
                    relativePath = GetProjectItemRelativePath(containerprojectitem, origfullpath)

                    i = relativePath.LastIndexOf(IO.Path.DirectorySeparatorChar)

                    If i >= 0 Then
                        relativePath = relativePath.Substring(0, i + 1)
                    Else
                        relativePath = ""
                    End If


                    vtpFullPath = relativePath & projectItem.Name

                End If
            End If

        Catch
            ' On failure the bare item name is returned, unless a path was already computed.
            If vtpFullPath Is Nothing Then vtpFullPath = projectItem.Name
        End Try

        Return vtpFullPath

    End Function

    ''' <summary>
    ''' Returns the path of the project containing the specified project item
    ''' </summary>
    Friend Shared Function GetContainingProjectPath(ByVal projectItem As EnvDTE.ProjectItem) As String

        Dim origPath As String

        Try
            ' Items with their own ProjectItems collection give the project through it. Otherwise
            ' the NullReferenceException falls back to the item's collection, and other exceptions
            ' propagate.
            origPath = GetProjectPath(projectItem.ProjectItems.ContainingProject)
        Catch ex As NullReferenceException
            origPath = GetProjectPath(projectItem.Collection.ContainingProject)
        End Try

        Return origPath

    End Function

    ''' <summary>
    ''' Returns project FullPath
    ''' </summary>
    Friend Shared Function GetProjectPath(ByVal project As EnvDTE.Project) As String
        Try
            Dim result As String = project.FullName


            ' For the relative-files kind, the FullPath property replaces FullName when it can be
            ' read.
            If IsSolutionFolder(project) Then
                Try
                    result = project.Properties.Item("FullPath").Value.ToString
                Catch
                End Try
            End If

            Return result

        Catch ex As NullReferenceException
            ' Only a NullReferenceException gives an empty string; other exceptions propagate.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns true if the project has a non-empty WebApplication.ToString property. The result is cached per project.
    ''' </summary>
    Friend Shared Function IsWebSiteProject(ByVal project As EnvDTE.Project) As Boolean

        Dim isWebApplicationProject As Boolean
        If IsWebApplicationDic.TryGetValue(project.FullName, isWebApplicationProject) Then
            Return isWebApplicationProject
        End If

        Try
            ' A missing property throws and counts as False.
            If project.Properties.Item("WebApplication.ToString").Value Is Nothing Then
                isWebApplicationProject = False
            Else
                isWebApplicationProject = True
            End If

        Catch
            isWebApplicationProject = False
        End Try

        IsWebApplicationDic.Add(project.FullName, isWebApplicationProject)
        Return isWebApplicationProject
    End Function

    ''' <summary>
    ''' Returns a VSProject reference, if supported for the specified project, otherwise Nothing
    ''' </summary>
    Friend Shared Function GetVSProject(ByVal project As EnvDTE.Project) As VSLangProj.VSProject
        ' Nothing when the project's automation object is not a VSProject, such as a web site.
        Return TryCast(project.Object, VSLangProj.VSProject)
    End Function

    ''' <summary>
    ''' Returns list of project references for various project kinds (Asp.Net website projects are supported too)
    ''' </summary>
    Friend Shared Function GetProjectReferences(ByVal project As EnvDTE.Project) As IEnumerable(Of ProjectReference)

        Dim res As New List(Of ProjectReference)

        Try
            Dim vsProject As VSLangProj.VSProject = GetVSProject(project)

            ' Projects without VSProject are tried as web sites. If that cast fails, the list
            ' stays empty.
            If vsProject Is Nothing Then
                ' Asp.Net website project
                Try
                    Dim webSiteProject As VsWebSite.VSWebSite = CType(project.Object, VsWebSite.VSWebSite)
                    For Each reference As VsWebSite.AssemblyReference In webSiteProject.References
                        res.Add(New ProjectReference(reference))
                    Next


                Catch
                    ' Some other project...
                End Try


            Else
                ' Asp.Net non-website project or any other project, which supports VSLangProj
                For Each reference As VSLangProj.Reference In vsProject.References
                    res.Add(New ProjectReference(reference))
                Next
            End If

        Catch
        End Try

        Return res
    End Function

    ''' <summary>
    ''' Returns the CodeModel for the project item.
    ''' If the item is not supporting CodeModel, Nothing is returned.
    ''' </summary>
    Public Shared Function GetFileCodeModel(ByVal projectItem As EnvDTE.ProjectItem) As EnvDTE.FileCodeModel
        If projectItem Is Nothing Then Return Nothing

        If Not (projectItem.FileCodeModel Is Nothing) Then Return projectItem.FileCodeModel

        ' first get the project that contains projectItem
        Dim project As EnvDTE.Project = projectItem.ContainingProject
        If Not (project Is Nothing) Then
            ' for CPS projects, search the matching items of all solution projects
            Dim kind As String = GetProjectTypeGuids(project)
            ' For CPS-kind projects the item's own FileCodeModel was Nothing. The same file is
            ' then searched for in all solution projects, and the first code model found is
            ' returned.
            If kind.Contains(VSProjectKindCPS) AndAlso Not searchingCpsItems Then
                searchingCpsItems = True
                Try
                    For Each item As EnvDTE.ProjectItem In GetProjectItems(projectItem)
                        Dim codeModel As EnvDTE.FileCodeModel = item.FileCodeModel
                        If Not codeModel Is Nothing Then
                            Return codeModel
                        End If
                    Next
                Finally
                    searchingCpsItems = False
                End Try
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Walks every valid project fully with GetAllProjectItems, keeping items that match by name,
    ''' kind and file path. It stops right after the first match that has a code model.
    ''' </summary>
    Private Shared Function GetProjectItems(ByVal projectItem As EnvDTE.ProjectItem) As IEnumerable(Of EnvDTE.ProjectItem)

        Dim rv As New List(Of EnvDTE.ProjectItem)

        Dim prj As EnvDTE.Project
        Dim projItem As EnvDTE.ProjectItem
        Dim legacyProjItemEnumerator As ProjectItemCollection


        For Each prj In GetAllProjects(projectItem.DTE)

            legacyProjItemEnumerator = GetAllProjectItems(prj)

            For Each projItem In legacyProjItemEnumerator


                If projItem.Name <> projectItem.Name Then Continue For

                If projItem.Kind <> projectItem.Kind Then Continue For
                If projItem.FileNames(1) <> projectItem.FileNames(1) Then Continue For

                rv.Add(projItem)

                ' stop at the first item that has a code model
                If Not projItem.FileCodeModel Is Nothing Then
                    Return rv
                End If

            Next
        Next

        Return rv
    End Function

#Region "Solution info"

    ''' <summary>
    ''' Returns solution full path or an empty string
    ''' </summary>
    Friend Shared Function GetSolutionPath(ByVal solution As EnvDTE.Solution) As String
        Dim solutionPath As String = String.Empty
        Try
            solutionPath = solution.FullName
            ' When FullName is empty, the solution's Path property is tried.
            If String.IsNullOrEmpty(solutionPath) Then
                solutionPath = CStr(solution.Properties.Item("Path").Value)
                If solutionPath Is Nothing Then
                    solutionPath = String.Empty
                End If
            End If
        Catch
            solutionPath = String.Empty
        End Try
        Return solutionPath
    End Function

    ''' <summary>
    ''' True only when the project count could be read and the solution is open. It is False when
    ''' the shell reports the solution as still loading. If the service or property is unavailable,
    ''' full loading is assumed.
    ''' </summary>
    Friend Shared Function IsSolutionReady(ByVal dte As EnvDTE.DTE) As Boolean

        ' -1 marks a failed Count read.
        Dim solCount As Integer = -1
        Dim isSolutionOpen As Boolean = False
        Dim isSolutionFullyLoaded As Boolean = True

        Dim vsSolution As Microsoft.VisualStudio.Shell.Interop.IVsSolution = GetSolutionService(dte)

        Try
            solCount = dte.Solution.Projects.Count
        Catch
        End Try

        Try
            isSolutionOpen = dte.Solution.IsOpen
        Catch
        End Try

        If Not vsSolution Is Nothing Then
            Try
                Dim fullyLoadedValue As Object = Nothing
                If vsSolution.GetProperty(VsIntegration.VsShellIds.__VSPROPID4.VSPROPID_IsSolutionFullyLoaded, fullyLoadedValue) = 0 Then
                    isSolutionFullyLoaded = CBool(fullyLoadedValue)
                End If
            Catch
            End Try
        End If

        Return ((solCount >= 0) And isSolutionOpen And (isSolutionFullyLoaded))

    End Function

    ''' <summary>
    ''' Returns Nothing when the solution service cannot be obtained.
    ''' </summary>
    Friend Shared Function GetSolutionService(ByVal dte As EnvDTE.DTE) _
        As Microsoft.VisualStudio.Shell.Interop.IVsSolution
        Dim vsSolution As Microsoft.VisualStudio.Shell.Interop.IVsSolution = Nothing
        Try
            Dim provider As IServiceProvider = New Microsoft.VisualStudio.Shell.ServiceProvider(DirectCast(dte, Microsoft.VisualStudio.OLE.Interop.IServiceProvider))
            Dim vsSolutionAsObject As Object = provider.GetService(GetType(Microsoft.VisualStudio.Shell.Interop.SVsSolution))
            vsSolution = CType(vsSolutionAsObject, Microsoft.VisualStudio.Shell.Interop.IVsSolution)
        Catch
        End Try
        Return vsSolution
    End Function

#End Region

    ''' <summary>
    ''' Returns all project items of the project, including the nested ones
    ''' </summary>
    Friend Shared Function GetAllProjectItems(ByVal project As EnvDTE.Project) As ProjectItemCollection
        Return GetProjectItemsRecursive(project.ProjectItems)
    End Function

    ''' <summary>
    ''' Includes items that have a code model or a known source or web extension. Nested items of
    ''' every item follow, each with its path relative to the project folder.
    ''' </summary>
    Private Shared Function GetProjectItemsRecursive(ByVal projectItems As EnvDTE.ProjectItems) As ProjectItemCollection
        Dim result As New ProjectItemCollection

        Try
            Dim projectPath As String = projectItems.ContainingProject.FullName

            For Each item As EnvDTE.ProjectItem In projectItems
                ' A failure on one item skips that item and its children only.
                Try
                    Dim codeModel As EnvDTE.FileCodeModel = Nothing
                    ' Web site projects skip the code model lookup and are included by extension
                    ' only.
                    If Not IsWebSiteProject(projectItems.ContainingProject) Then
                        codeModel = GetFileCodeModel(item)
                    End If

                    Dim include As Boolean = False
                    If codeModel IsNot Nothing Then
                        include = True
                    End If

                    ' Extension checks are case-sensitive, so ".VB" does not match ".vb".
                    Dim fileName As String = item.FileNames(1)
                    If codeModel IsNot Nothing Then
                        ' .aspx pages with related files are left out even when they have a code
                        ' model.
                        If fileName.EndsWith(".aspx") Then
                            Try
                                If CType(item.Object, VsWebSite.VSWebProjectItem).RelatedFiles.Count > 0 Then
                                    include = False
                                End If
                            Catch
                            End Try
                        End If
                    ElseIf fileName.EndsWith(".aspx") OrElse fileName.EndsWith(".vb") OrElse fileName.EndsWith(".cs") OrElse fileName.EndsWith(".asax") OrElse fileName.EndsWith(".ascx") OrElse fileName.EndsWith(".ashx") OrElse fileName.EndsWith(".asmx") OrElse fileName.EndsWith(".master") Then
                        If fileName.EndsWith(".aspx") Then
                            Try
                                If CType(item.Object, VsWebSite.VSWebProjectItem).RelatedFiles.Count = 0 Then
                                    include = True
                                End If
                            Catch
                                ' When the item is not a web project item, an .aspx file is
                                ' included only if it has no child items.
                                If item.ProjectItems Is Nothing OrElse item.ProjectItems.Count = 0 Then
                                    include = True
                                End If
                            End Try
                        Else
                            include = True
                        End If
                    End If

                    If include Then
                        result.Add(item, GetProjectItemRelativePath(item, projectPath))
                    End If

                    ' Children are walked whether or not the parent was included, so folders add
                    ' their contents.
                    If item.ProjectItems IsNot Nothing AndAlso item.ProjectItems.Count > 0 Then
                        Dim subItems As New ProjectItemCollection
                        subItems = GetProjectItemsRecursive(item.ProjectItems)
                        For Each subItem As EnvDTE.ProjectItem In subItems
                            result.Add(subItem, GetProjectItemRelativePath(subItem, projectPath))
                        Next
                    End If
                Catch
                End Try
            Next
        Catch
        End Try

        Return result
    End Function

End Class
