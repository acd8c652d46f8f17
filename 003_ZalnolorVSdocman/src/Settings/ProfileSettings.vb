Imports EnvDTE
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.ComponentModel

Namespace Settings

    ''' <summary>
    ''' User preferences handling functions
    ''' </summary>
    Friend Class ProfileSettings
        Inherits SettingsBase


        ''' <summary>
        ''' Creates profile provider used for main preferences storage.
        ''' </summary>
        Private Shared Function GetProfileProvider(ByVal dte As DTE) As IProfileProvider
            ' Get application data folder
            Dim appFolder As String
            appFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

            ' The settings file lives in this folder, so the folder must exist before the provider
            ' opens or creates the file. CreateDirectory does nothing when it already exists. The
            ' folder name must stay equal to the one used in SettingsFile.
            System.IO.Directory.CreateDirectory(Path.Combine(appFolder, "VSdocman"))

            ' The per-version profile passes False for enabledWarning, while SavePreferencesToFile
            ' and LoadPreferencesFromFile pass True.
            Return New XmlFileProfileProvider(SettingsFile(dte), False)
        End Function

        ''' <summary>
        ''' Builds the full path of the preferences file, so each Visual Studio version keeps its
        ''' own separate settings.
        ''' </summary>
        Private Shared Function SettingsFile(ByVal dte As DTE) As String
            ' Get the application data folder
            Dim appFolder As String
            appFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

            ' The Visual Studio version contains a dot which is replaced in the file
            ' name by underscore.
            Dim profileName As String = dte.Version.Replace(".", "_")
            ' For a version string such as "12.0" this gives "Prefs-12_0.xml" in the VSdocman
            ' subfolder of the roaming application data folder.
            profileName = "Prefs-" & profileName & ".xml"
            profileName = Path.Combine(appFolder, "VSdocman\" & profileName)

            Return profileName
        End Function

        ''' <summary>
        ''' Saves the given properties to the VSdocman profile
        ''' </summary>
        ''' <param name="windowBounds">position and size of the progress window</param>
        Friend Shared Sub SaveProgressWindowLayout(ByVal windowBounds As ProgressDlg.WindowBounds, _
                ByVal dte As DTE)
            ' Every failure is swallowed, so a layout that cannot be written is lost silently and
            ' nothing reaches the caller.
            Try
                ' Store the window position and size
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                ' These key names must match those read in LoadProgressWindowLayout. All profiles
                ' share one root element, so they must also be unique across the whole file.
                profile.AddProperty("progressWindowLeft", windowBounds.Left)
                profile.AddProperty("progressWindowTop", windowBounds.Top)
                profile.AddProperty("progressWindowWidth", windowBounds.Width)
                profile.AddProperty("progressWindowHeight", windowBounds.Height)

                ' A new provider is created on each call, so every save opens the file afresh.
                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the given properties from the VSdocman profile
        ''' </summary>
        ''' <param name="windowBounds">position and size of the progress window</param>
        Friend Shared Sub LoadProgressWindowLayout(ByVal windowBounds As ProgressDlg.WindowBounds, _
                ByVal dte As DTE)
            Try
                ' Get progress window preference from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("progressWindowLeft", GetType(Integer))
                profile.AddProperty("progressWindowTop", GetType(Integer))
                profile.AddProperty("progressWindowWidth", GetType(Integer))
                profile.AddProperty("progressWindowHeight", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                ' XmlFileProfileProvider ignores the profile name and always reads the single
                ' appSettings element.
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Read and set window preferences (if they are stored)
                Try
                    ' Each value is applied in its own Try, so a missing or unreadable entry
                    ' leaves only that bound unchanged while the others are still applied.
                    windowBounds.Left = profile.GetIntegerProperty("progressWindowLeft")
                Catch
                End Try

                Try
                    windowBounds.Top = profile.GetIntegerProperty("progressWindowTop")
                Catch
                End Try

                Try
                    windowBounds.Width = profile.GetIntegerProperty("progressWindowWidth")
                Catch
                End Try

                Try
                    windowBounds.Height = profile.GetIntegerProperty("progressWindowHeight")
                Catch
                End Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Saves the given properties to the VSdocman profile
        ''' </summary>
        ''' <param name="form">instance of the form</param>
        Friend Shared Sub SaveMainWindowLayout(ByVal dte As DTE, _
                ByVal form As VSdocmanMainForm)
            Try
                ' Store the main window position and size
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("mainWindowLeft", form.Left)
                profile.AddProperty("mainWindowTop", form.Top)
                profile.AddProperty("mainWindowWidth", form.Width)
                profile.AddProperty("mainWindowHeight", form.Height)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the main window properties from the VSdocman profile
        ''' </summary>
        ''' <param name="form">instance of the form</param>
        Friend Shared Sub LoadMainWindowLayout(ByVal dte As DTE, _
                ByVal form As VSdocmanMainForm)
            Try
                ' Get main window preference from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("mainWindowLeft", GetType(Integer))
                profile.AddProperty("mainWindowTop", GetType(Integer))
                profile.AddProperty("mainWindowWidth", GetType(Integer))
                profile.AddProperty("mainWindowHeight", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Read window preferences (if they are stored)
                If profile("mainWindowWidth") IsNot Nothing Then
                    ' Size is applied before position because EnsureFormVisibleOnScreen measures
                    ' the overlap with the form's current Width and Height.
                    Try
                        form.Width = profile.GetIntegerProperty("mainWindowWidth")
                    Catch
                    End Try
                End If

                If profile("mainWindowHeight") IsNot Nothing Then
                    Try
                        form.Height = profile.GetIntegerProperty("mainWindowHeight")
                    Catch
                    End Try
                End If

                ' Position starts from the current one, so a missing left or top keeps that
                ' coordinate. The form moves only if enough of it would lie on a screen.
                Dim left As Integer = form.Left
                Dim top As Integer = form.Top
                Try
                    left = profile.GetIntegerProperty("mainWindowLeft")
                Catch
                End Try

                Try
                    top = profile.GetIntegerProperty("mainWindowTop")
                Catch
                End Try

                EnsureFormVisibleOnScreen(form, left, top)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Saves the reference select form properties to the VSdocman profile
        ''' </summary>
        ''' <param name="form">instance of the form to save</param>
        Friend Shared Sub SaveReferenceSelectDlgLayout(ByVal dte As DTE, _
                ByVal form As ReferenceSelectDlg)
            Try
                ' Store the dialog position and size
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("referenceSelDlgLeft", form.Left)
                profile.AddProperty("referenceSelDlgTop", form.Top)
                profile.AddProperty("referenceSelDlgWidth", form.Width)
                profile.AddProperty("referenceSelDlgHeight", form.Height)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the reference select form properties from the VSdocman profile
        ''' </summary>
        ''' <param name="form">instance of the form</param>
        Friend Shared Sub LoadReferenceSelectDlgLayout(ByVal dte As DTE, _
                ByVal form As ReferenceSelectDlg)
            Try
                ' Get dialog preference from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("referenceSelDlgLeft", GetType(Integer))
                profile.AddProperty("referenceSelDlgTop", GetType(Integer))
                profile.AddProperty("referenceSelDlgWidth", GetType(Integer))
                profile.AddProperty("referenceSelDlgHeight", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Read window preferences (if they are stored)
                Try
                    ' Size goes first, for the same reason as in LoadMainWindowLayout: the
                    ' visibility check uses the form's current size.
                    form.Width = profile.GetIntegerProperty("referenceSelDlgWidth")
                Catch
                End Try

                Try
                    form.Height = profile.GetIntegerProperty("referenceSelDlgHeight")
                Catch
                End Try

                Dim left As Integer = form.Left
                Dim top As Integer = form.Top
                Try
                    left = profile.GetIntegerProperty("referenceSelDlgLeft")
                Catch
                End Try

                Try
                    top = profile.GetIntegerProperty("referenceSelDlgTop")
                Catch
                End Try

                EnsureFormVisibleOnScreen(form, left, top)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Saves the commenteditor dialog options to the VSdocman profile
        ''' </summary>
        ''' <param name="commentEditorCtl">comment editor control</param>
        Friend Shared Sub SaveCommentEditorCtlSettings(ByVal dte As DTE, _
                ByVal commentEditorCtl As Zalnolor.CommentEditor.CommentEditorCtl)
            Try
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("editorWindowWysiwyg", commentEditorCtl.UseWysiwygMode)
                profile.AddProperty("editorWindowHighlightEditable", commentEditorCtl.HighlightEditableRegions)
                profile.AddProperty("editorWindowFontSize", commentEditorCtl.FontSize)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the commenteditor dialog options from the VSdocman profile
        ''' </summary>
        ''' <param name="commentEditorCtl">comment editor control</param>
        Friend Shared Sub LoadCommentEditorCtlSettings(ByVal dte As DTE, _
                ByVal commentEditorCtl As Zalnolor.CommentEditor.CommentEditorCtl)
            Try
                ' Get general properties from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("editorWindowWysiwyg", GetType(Boolean))
                profile.AddProperty("editorWindowHighlightEditable", GetType(Boolean))
                profile.AddProperty("editorWindowFontSize", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Read properties
                Try
                    ' Each option is read separately so one missing or invalid entry does not
                    ' block the others.
                    commentEditorCtl.UseWysiwygMode = profile.GetBoolProperty("editorWindowWysiwyg")
                Catch
                End Try
                Try
                    commentEditorCtl.HighlightEditableRegions = _
                        profile.GetBoolProperty("editorWindowHighlightEditable")
                Catch
                End Try
                Try
                    commentEditorCtl.FontSize = profile.GetIntegerProperty("editorWindowFontSize")
                Catch
                End Try
            Catch

            End Try
        End Sub


        ''' <summary>
        ''' Saves the given form properties to the VSdocman profile, according
        ''' to the resizing changes that were done.
        ''' </summary>
        ''' <param name="form">instance of the form</param>
        Friend Shared Sub SaveCommentEditorDlgLayout( _
                ByVal dte As DTE, ByVal form As CommentEditorDlg)
            ' The control settings are saved first in their own guarded call, so a failure there
            ' does not stop the layout save below.
            SaveCommentEditorCtlSettings(dte, form.CommentEditorCtl_0)

            Try
                ' Store the editor window position and size
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("editorWindowLeft", form.Left)
                profile.AddProperty("editorWindowTop", form.Top)
                profile.AddProperty("editorWindowWidth", form.Width)
                profile.AddProperty("editorWindowHeight", form.Height)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the given form properties from the VSdocman profile, according to
        ''' the resizing changes that were done.
        ''' </summary>
        Friend Shared Sub LoadCommentEditorDlgLayout( _
                    ByVal dte As DTE, ByVal form As CommentEditorDlg)
            ' Control settings load in their own guarded call, so a failure there does not stop
            ' the layout from loading.
            LoadCommentEditorCtlSettings(dte, form.CommentEditorCtl_0)

            Try
                ' Get editor window preference from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("editorWindowLeft", GetType(Integer))
                profile.AddProperty("editorWindowTop", GetType(Integer))
                profile.AddProperty("editorWindowWidth", GetType(Integer))
                profile.AddProperty("editorWindowHeight", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Read window preferences (if they are stored)
                Try
                    ' Size before position, because the visibility check uses the form's current
                    ' size.
                    form.Width = profile.GetIntegerProperty("editorWindowWidth")
                Catch
                End Try

                Try
                    form.Height = profile.GetIntegerProperty("editorWindowHeight")
                Catch
                End Try

                Dim left As Integer = form.Left
                Dim top As Integer = form.Top
                Try
                    left = profile.GetIntegerProperty("editorWindowLeft")
                Catch
                End Try

                Try
                    top = profile.GetIntegerProperty("editorWindowTop")
                Catch
                End Try

                EnsureFormVisibleOnScreen(form, left, top)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Sets form's position.
        ''' </summary>
        ''' <remarks>The form is moved to the given position only if a visible
        ''' part of at least 20 x 20 pixels would intersect some screen. Remark: 
        ''' this also supports multi-screen systems.</remarks>
        Friend Shared Function EnsureFormVisibleOnScreen(ByVal form As System.Windows.Forms.Form, _
                ByVal left As Integer, ByVal top As Integer) As Boolean
            ' Check whether enough of the form would be visible on some screen
            Dim rect As New Rectangle(left, top, form.Width, form.Height)
            ' This becomes True if any single screen overlaps the form by at least 20 x 20 pixels.
            ' The form does not have to fit on one screen.
            Dim isOnScreen As Boolean = False
            For Each currentScreen As Screen In Screen.AllScreens
                Dim result As Rectangle = Rectangle.Intersect(rect, currentScreen.Bounds)
                ' Intersect returns an empty rectangle when there is no overlap. Example: an 800 x
                ' 600 form at left -790 on a screen starting at 0 overlaps only 10 pixels wide and
                ' is not moved.
                If result.Width > 19 And result.Height > 19 Then
                    isOnScreen = True
                End If
            Next

            If isOnScreen Then
                form.Left = left
                form.Top = top
            End If

            ' When False, the form keeps its previous position.
            Return isOnScreen
        End Function

        ''' <summary>
        ''' Stores whether the settings warning should still be shown. LoadSettingsWarningFlag reads
        ''' it back.
        ''' </summary>
        Friend Shared Sub SaveSettingsWarningFlag(ByVal dte As DTE, ByVal bEnableWarning As Boolean)
            Try
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("showSettingsWarning", bEnableWarning)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads 'show settings warning' property from the VSdocman profile.
        ''' </summary>
        ''' <remarks>When not set yet, then True is returned by default.</remarks>
        Friend Shared Function LoadSettingsWarningFlag(ByVal dte As DTE) As Boolean
            Try
                ' Get general properties from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("showSettingsWarning", GetType(Boolean))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                ' Any exception while reading ends in the Catch, which returns True, so the
                ' warning is shown by default.
                Return profile.GetBoolProperty("showSettingsWarning")
            Catch ex As Exception
                ' If not set yet, show the warning.
                Return True
            End Try
        End Function

        ''' <summary>
        ''' Saves the Day, Month and Year values to the VSdocman profile
        ''' </summary>
        Friend Shared Sub SaveLastUpdateCheck(ByVal dte As DTE, ByVal d As Date)
            Try
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                ' The date is kept as three integers, so reading it back needs no date string
                ' parsing and no culture format.
                profile.AddProperty("lastUpdateCheck_day", d.Day)
                profile.AddProperty("lastUpdateCheck_month", d.Month)
                profile.AddProperty("lastUpdateCheck_year", d.Year)

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Write(profile)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the last update check date, or 1 January 1990 when it cannot be read.
        ''' </summary>
        Friend Shared Function LoadLastUpdateCheck(ByVal dte As DTE) As Date
            Try
                ' Get general properties from the settings file
                Dim profile As GeneralProfile
                profile = New GeneralProfile
                profile.AddProperty("lastUpdateCheck_day", GetType(Integer))
                profile.AddProperty("lastUpdateCheck_month", GetType(Integer))
                profile.AddProperty("lastUpdateCheck_year", GetType(Integer))

                Dim prefsManager As IProfileProvider = GetProfileProvider(dte)
                prefsManager.Read(profile, DefaultProfileName, False)

                Dim d, m, y As Integer
                d = profile.GetIntegerProperty("lastUpdateCheck_day")
                m = profile.GetIntegerProperty("lastUpdateCheck_month")
                y = profile.GetIntegerProperty("lastUpdateCheck_year")

                ' The Date constructor throws for combinations such as day 31 with month 2, and
                ' the Catch then returns the fallback.
                Return New Date(y, m, d)
            Catch
                ' Any failure, including a missing file or an invalid stored date, returns this
                ' fixed date.
                Return New Date(1990, 1, 1)
            End Try
        End Function

        ''' <summary>
        ''' Reads the given preferences properties from the VSdocman profile
        ''' </summary>
        ''' <returns>data object with all VSdocman options</returns>
        Friend Shared Function LoadPreferences(ByVal dte As DTE) As Preferences
            Dim preferences As Preferences
            preferences = New Preferences
            ' Defaults are applied before the read, so values stored in the file take precedence
            ' over them.
            preferences.SetDefaultValues()

            ' Unlike the layout methods, this has no Try, so a read failure reaches the caller.
            ReadPreferencesFromProfileProvider(GetProfileProvider(dte), _
                                               preferences)

            Return preferences
        End Function

        ''' <summary>
        ''' Shared by the per-version profile and arbitrary files, so both read the same property
        ''' set.
        ''' </summary>
        Private Shared Sub ReadPreferencesFromProfileProvider( _
                ByVal prefsManager As IProfileProvider, _
                ByVal preferences As Preferences)
            prefsManager.Read(preferences, DefaultProfileName, False)
        End Sub

        ''' <summary>
        ''' Saves the VSdocman options preferences to the VSdocman profile
        ''' </summary>
        ''' <param name="preferences">Provides access to all VSdocman options</param>
        Friend Shared Sub SavePreferences(ByVal dte As DTE, _
                ByVal preferences As Preferences)
            ' There is no Try here either, so a write failure reaches the caller.
            WritePreferencesToProfileProvider(GetProfileProvider(dte), _
                                              preferences)
        End Sub

        Private Shared Sub WritePreferencesToProfileProvider( _
                ByVal prefsManager As IProfileProvider, _
                ByVal preferences As Preferences)
            prefsManager.Write(preferences)
        End Sub

        ''' <summary>
        ''' Writes to any chosen file instead of the per-version profile.
        ''' </summary>
        Friend Shared Sub SavePreferencesToFile(ByVal configFileLocation As String, _
                ByVal preferences As Preferences)
            ' Create the preference manager
            Dim manager As New XmlFileProfileProvider(configFileLocation, True)

            ' Save the preferences
            WritePreferencesToProfileProvider(manager, preferences)
        End Sub

        ''' <summary>
        ''' Unlike LoadPreferences, this does not call SetDefaultValues, so the caller decides the
        ''' starting values of the instance it passes in.
        ''' </summary>
        Friend Shared Sub LoadPreferencesFromFile(ByVal configFileLocation As String, _
                ByVal preferences As Preferences)
            ' Create the preference manager
            Dim manager As New XmlFileProfileProvider(configFileLocation, True)

            ' Get the preferences
            ReadPreferencesFromProfileProvider(manager, preferences)
        End Sub

    End Class


End Namespace
