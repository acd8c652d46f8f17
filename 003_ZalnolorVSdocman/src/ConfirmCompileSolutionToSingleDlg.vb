' Lets the user pick which profile properties apply before compiling, while a fixed set of names
' stays always selected. The caller fills SelectedPropertyNames before showing the dialog. On
' load, that list has the disabled names removed and the mandatory names added, and is then handed
' to the selector. Compile writes the selector's choice back and returns OK. Edit returns Cancel
' with EditCommonRequested set, so callers can tell it from a plain Cancel. Copy to common opens a
' second dialog without closing this one.
Imports Zalnolor.VSdocman.Settings

Friend Class ConfirmCompileSolutionToSingleDlg

    Private m_editedProject As EnvDTE.Project
    Private m_commonPropertiesProject As EnvDTE.Project
    Private m_settings As SettingsManager

    ''' <summary>
    ''' Must be set before the form loads. If it is Nothing, building the list in Load throws, the
    ''' empty Catch swallows it, and the selector is left uninitialized. After an OK result it holds
    ''' the user's choice.
    ''' </summary>
    Public Property SelectedPropertyNames() As IEnumerable(Of String)
        Get
            Return m_selectedPropertyNames
        End Get
        Set(ByVal value As IEnumerable(Of String))
            m_selectedPropertyNames = value
        End Set
    End Property
    Private m_selectedPropertyNames As IEnumerable(Of String)

    ''' <summary>
    ''' If the dialog was closed by the Edit button, this property is true.
    ''' </summary>
    Public ReadOnly Property EditCommonRequested() As Boolean
        Get
            Return m_editCommonRequested
        End Get
    End Property
    ''' <summary>
    ''' Set only by the Edit button and never reset, so it is true whenever that button closed the
    ''' dialog.
    ''' </summary>
    Dim m_editCommonRequested As Boolean = False

    Public Sub New( _
        ByVal editedProject As EnvDTE.Project, _
        ByVal settings As SettingsManager)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.m_editedProject = editedProject
        Me.m_settings = settings

        ' The solution store's project is the only target the copy button writes to.
        Me.m_commonPropertiesProject = settings.SolutionStore.Project

        ' The designer's tooltip text is used as a format string, with the edited project's name
        ' filling its first placeholder.
        CompileToolTip.SetToolTip(ButtonCopyToCommon, _
            String.Format(CompileToolTip.GetToolTip(ButtonCopyToCommon), editedProject.Name))
    End Sub

    Private Sub ConfirmCompileSolutionToSingleDlg_Load(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim projectProfile As Settings.Profile = _
                New Settings.ProjectProfile()

            'these are mandatory, because they always influence the processing of the project
            Dim mandatory As New List(Of String)
            mandatory.Add("helpTitle")
            mandatory.Add("templatePath")
            mandatory.Add("fileNamingConvention")
            mandatory.Add("customTopics")
            mandatory.Add("emptyOutputFolder")
            mandatory.Add("outputPath")
            mandatory.Add("templateFolder")

            ' These names are also removed from the selection below, so they can never start out
            ' checked.
            Dim disabled As New List(Of String)
            disabled.Add("comCodeFiles")
            disabled.Add("ExcludedCodeFiles")

            Dim selected As New List(Of String)(SelectedPropertyNames)
            selected.Remove("comCodeFiles")
            selected.Remove("ExcludedCodeFiles")
            ' Each mandatory name is appended only if absent, to avoid duplicates. For example,
            ' {"outputPath", "comCodeFiles"} becomes {"outputPath", "helpTitle", "templatePath",
            ' "fileNamingConvention", "customTopics", "emptyOutputFolder", "templateFolder"}.
            If Not selected.Contains("helpTitle") Then
                selected.Add("helpTitle")
            End If
            If Not selected.Contains("templatePath") Then
                selected.Add("templatePath")
            End If
            If Not selected.Contains("fileNamingConvention") Then
                selected.Add("fileNamingConvention")
            End If
            If Not selected.Contains("customTopics") Then
                selected.Add("customTopics")
            End If
            If Not selected.Contains("emptyOutputFolder") Then
                selected.Add("emptyOutputFolder")
            End If
            If Not selected.Contains("outputPath") Then
                selected.Add("outputPath")
            End If
            If Not selected.Contains("templateFolder") Then
                selected.Add("templateFolder")
            End If

            ProfilePropertiesSelector1.Initialize(projectProfile, mandatory, disabled, selected)
        Catch
        End Try
    End Sub

    Private Sub ButtonCompile_Click(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles ButtonCompile.Click
        Try
            ' The selection is stored before closing so the caller can read it once ShowDialog
            ' returns OK.
            SelectedPropertyNames = ProfilePropertiesSelector1.SelectedProperties
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonEditCommon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditCommon.Click
        Try
            m_editCommonRequested = True
            ' Returns Cancel like the Cancel button, and the flag set above is what distinguishes
            ' the two.
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonCopyToCommon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCopyToCommon.Click
        Try
            If m_editedProject IsNot Nothing Then
                Dim toProjects As New List(Of EnvDTE.Project)
                toProjects.Add(m_commonPropertiesProject)

                'choose properties
                Dim dlg As New Settings.Gui.CopyProjectProperties(m_editedProject, toProjects)
                ' Changes are copied only when the property dialog returns OK, and this dialog
                ' stays open afterwards.
                Dim dr As DialogResult = dlg.ShowDialog()
                If dr = Windows.Forms.DialogResult.OK Then
                    'copy the properties
                    m_settings.CopySettings(dlg.FromProject, dlg.ToProjects, dlg.PropertiesToCopy)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ConfirmCompileSolutionToSingleDlg_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            Dim parentControl As Control = CType(sender, Control)

            ' This keeps a minimum size of 300 by 500. Resizing here raises Resize again, but the
            ' checks then fail, so it does not loop.
            If parentControl.Width < 300 Then
                parentControl.Width = 300
            End If

            If parentControl.Height < 500 Then
                parentControl.Height = 500
            End If
        Catch
        End Try
    End Sub
End Class
