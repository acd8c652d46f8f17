Imports System.IO
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' The settings the main window edits through SettingsManager: temporary copies of the project,
''' solution and preference files that ApplyChanges writes back.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' Edits a project profile and a solution profile through one SettingsManager, checks that only
    ''' the manager's state changes, then applies the changes and reloads them from the files on
    ''' disk.
    ''' </summary>
    <Fact>
    Public Sub AppliedChangesReachTheProjectAndSolutionVsdocFiles()
        Dim dte As EnvDTE.DTE = CompileTests.OpenSample()
        Try
            Dim project As EnvDTE.Project = CompileTests.FindProject(dte, "VbLib")
            Dim manager As SettingsManager = SettingsManager.Create(dte)
            ' A manager just created from the open solution reports no edits.
            Assert.False(manager.IsModified())

            ' Settings taken from the manager are the ones its AreProjectsModified check later
            ' reports as changed after SaveProfile.
            Dim settings As ProjectSettings2 = manager.GetProjectSettings(project)
            Dim profile As New ProjectProfile()
            settings.LoadProfile("default", profile)
            profile.helpTitle = "Shapes Reference"
            settings.SaveProfile(profile)
            Dim solutionProfile As New SolutionProfile()
            manager.SolutionStore.LoadProfile("default", solutionProfile)
            ' Saving the default profile under a new name adds "release" to the store, and after
            ' ApplyChanges it is also the active solution profile.
            solutionProfile.ProfileName = "release"
            manager.SolutionStore.SaveProfile(solutionProfile)

            ' Nothing reaches the real files before ApplyChanges.
            Assert.True(manager.AreProjectsModified())
            Assert.True(manager.SolutionStore.IsModified)
            ' The project's settings file replaces the project's extension, while the solution's
            ' file, checked at the end, appends .vsdoc to the full name.
            Assert.False(File.Exists(Path.ChangeExtension(project.FullName, ".vsdoc")))

            manager.ApplyChanges()
            manager.DeleteTemporaryFiles()

            Dim reloaded As New ProjectProfile()
            ' Values are read back with the shared loader and a new store rather than the manager,
            ' so they must come from the written files.
            ProjectSettings2.LoadProfileForProject(project, "default", reloaded)
            Assert.Equal("Shapes Reference", reloaded.helpTitle)
            Dim store As New SolutionProfileStore(dte.Solution, False)
            Assert.True(store.ProfileExists("release"))
            Assert.Equal("release", store.GetActiveProfileName())
            Assert.True(File.Exists(dte.Solution.FullName & ".vsdoc"))
        Finally
            ' Quit runs even when an assertion fails, so no automation instance is left open.
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub SolutionProfilesNameTheProfileOfEachProject()
        Dim dte As EnvDTE.DTE = CompileTests.OpenSample()
        Try
            Dim project As EnvDTE.Project = CompileTests.FindProject(dte, "VbLib")
            ' Here the project settings are created directly instead of through a manager.
            Dim projectSettings As New ProjectSettings2(project, True)
            Dim detailed As New ProjectProfile()
            projectSettings.LoadProfile("default", detailed)
            detailed.ProfileName = "detailed"
            detailed.comPrivate = True
            projectSettings.SaveProfile(detailed)

            Dim store As New SolutionProfileStore(dte.Solution, True)
            Dim release As New SolutionProfile()
            store.LoadProfile("default", release)
            release.ProfileName = "release"
            ' The release profile maps this project to its "detailed" profile.
            release.SetProjectInfo(project, "detailed", True)
            store.SaveProfile(release)

            ' The active solution profile picks the project's "detailed" profile; the default one
            ' keeps the project's default profile.
            Dim loaded As New ProjectProfile()
            store.LoadProjectProfileFromSolutionProfile(store.GetActiveSolutionProfile(), project, loaded)
            Assert.True(loaded.comPrivate)
            Dim byDefault As New ProjectProfile()
            store.LoadProjectProfile("default", project, byDefault)
            Assert.False(byDefault.comPrivate)
        Finally
            dte.Quit()
        End Try
    End Sub

End Class
