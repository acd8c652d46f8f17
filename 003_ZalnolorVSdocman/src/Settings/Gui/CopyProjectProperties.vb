' Runs a two-panel dialog for copying profile settings from one project to others. The constructor
' stores the source project and a list of every other project. On load, the first panel gets a
' property selector built from a ProjectProfile, and the second panel gets a checked tree of those
' projects. Next and Back switch which panel is visible. OK stores the chosen property names and
' checked projects, which callers read through FromProject, ToProjects and PropertiesToCopy once
' the dialog returns OK.
Namespace Settings.Gui
Public Class CopyProjectProperties

    Private m_AllProjects As IEnumerable(Of EnvDTE.Project)
    Private m_FromProject As EnvDTE.Project

    ''' <summary>
    ''' Starts as every project except the source and is replaced by only the checked projects when
    ''' OK is clicked.
    ''' </summary>
    Private m_ToProjects As IEnumerable(Of EnvDTE.Project)
    Private m_SelectedProperties As IEnumerable(Of String)

    ''' <summary>
    ''' Filled lazily by GetFont on its first call.
    ''' </summary>
    Private m_FontBold As Font = Nothing
    Private m_FontNormal As Font = Nothing

    Public ReadOnly Property FromProject() As EnvDTE.Project
        Get
            Return m_FromProject
        End Get
    End Property

    Public ReadOnly Property ToProjects() As IEnumerable(Of EnvDTE.Project)
        Get
            Return m_ToProjects
        End Get
    End Property

    Public ReadOnly Property PropertiesToCopy() As IEnumerable(Of String)
        Get
            Return m_SelectedProperties
        End Get
    End Property

#Region "Initialize"
    ''' <summary>
    ''' Initializes a new instance of the <see cref="CopyProjectProperties"/> class.
    ''' </summary>
    ''' <param name="fromProject">Source project.</param>
    ''' <param name="allProjects">All projects in the solution (We need all projects, not only supported projects, because it would not allow copying properties between VB and CS projects)</param>
    Public Sub New(ByVal fromProject As EnvDTE.Project, ByVal allProjects As IEnumerable(Of EnvDTE.Project))
        MyBase.New()
        InitializeComponent()

        'Destination projects must be without the source one.
        Dim destProjects As New List(Of EnvDTE.Project)
        For Each p As EnvDTE.Project In allProjects
            ' The test compares references, so only the same object instance as the source is left
            ' out.
            If p IsNot fromProject Then destProjects.Add(p)
        Next

        Me.m_FromProject = fromProject
        Me.m_ToProjects = destProjects
        ' Both fields share the filtered list, so the tree never offers the source project as a
        ' destination.
        Me.m_AllProjects = destProjects

    End Sub

#End Region

#Region "GUI Elements"
    Private Sub CopyProjectProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any exception during loading is swallowed, so the form still opens even if some controls
        ' were not filled.
        Try
            LabelFromProjectName.Text = FromProject.Name

            SetPanelPageData()

            Dim profile As Profile = New ProjectProfile

            ' The two code-file list properties go to the selector as a separate list and are
            ' removed from the full list below, so they appear only in that first list.
            Dim doNotTouchProps As List(Of String) = New List(Of String)
            doNotTouchProps.Add("comCodeFiles")
            doNotTouchProps.Add("ExcludedCodeFiles")

            Dim allProps As List(Of String) = New List(Of String)

            For Each item As Configuration.SettingsProperty In profile.Properties
                allProps.Add(item.Name)
            Next

            allProps.Remove("comCodeFiles")
            allProps.Remove("ExcludedCodeFiles")

            ProfilePropertiesSelector1.Initialize(profile, doNotTouchProps, Nothing, allProps)

            InitializePanel2()

        Catch
        End Try
    End Sub

#Region "Panels"

    Private Sub SetPanelPageData()
        Me.Panel1.Visible = True
        Me.Panel2.Visible = False
    End Sub

    ''' <summary>
    ''' Moves to the second panel without checking the property selection.
    ''' </summary>
    Private Sub ButtonNext1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNext1.Click
        Try
            SetPanelPageResults()
        Catch
        End Try
    End Sub

    Private Sub SetPanelPageResults()
        Me.Panel1.Visible = False
        Me.Panel2.Visible = True
    End Sub

    Private Sub ButtonBack2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBack2.Click
        Try
            SetPanelPageData()
        Catch
        End Try
    End Sub

#End Region

#Region "Projects TreeView"
    Private Sub InitializePanel2()
        TreeViewProjects.BeginUpdate()
        TreeViewProjects.Nodes.Clear()

        Dim rootNode As New System.Windows.Forms.TreeNode("Available projects")
        TreeViewProjects.Nodes.Add(rootNode)

        Dim projNode As System.Windows.Forms.TreeNode
        ' Each node's Tag holds its project so GetSelectedProjects can map checked nodes back.
        ' Every node starts checked and in the regular font.
        For Each proj As EnvDTE.Project In m_AllProjects
            projNode = rootNode.Nodes.Add(proj.Name)
            projNode.Tag = proj
            projNode.Checked = True
            projNode.NodeFont = Me.GetFont(False)
        Next

        ' Sorting by node text shows projects alphabetically, not in the order they were passed
        ' in.
        TreeViewProjects.Sort()
        TreeViewProjects.ExpandAll()
        TreeViewProjects.EndUpdate()
    End Sub

    ''' <summary>
    ''' The first call makes the tree's own font bold and builds a regular copy from it. The root
    ''' node, which has no NodeFont of its own, therefore shows bold, while project nodes use the
    ''' regular font.
    ''' </summary>
    Private Function GetFont(ByVal bold As Boolean) As Font
        If m_FontBold Is Nothing Then
            TreeViewProjects.Font = New Font(TreeViewProjects.Font, FontStyle.Bold)
            m_FontBold = TreeViewProjects.Font
            m_FontNormal = New Font(m_FontBold, FontStyle.Regular)
        End If

        If bold Then
            Return m_FontBold
        Else
            Return m_FontNormal
        End If
    End Function

    ''' <summary>
    ''' Gets a list of selected projects
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSelectedProjects() As IEnumerable(Of EnvDTE.Project)
        Dim selectedProjects As New List(Of EnvDTE.Project)

        ' Relies on InitializePanel2 having put the single root at index 0. Only the root's direct
        ' children are read, and the root's own check state is ignored.
        Dim nodes As TreeNode = TreeViewProjects.Nodes.Item(0)
        For Each n As TreeNode In nodes.Nodes
            If n.Checked Then
                selectedProjects.Add(TryCast(n.Tag, EnvDTE.Project))
            End If
        Next
        Return selectedProjects
    End Function
#End Region

#Region "Buttons"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        m_SelectedProperties = Me.ProfilePropertiesSelector1.SelectedProperties
        m_ToProjects = Me.GetSelectedProjects()

        'Check if there is at least one destination project selected.
        Dim destlist As List(Of EnvDTE.Project) = New List(Of EnvDTE.Project)(ToProjects)
        If destlist.Count = 0 Then
            If MessageBox.Show("There is no destination project selected", "No destination project", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Cancel Then
                Return
            End If
        End If

        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' The stored selections are not touched here, so PropertiesToCopy stays Nothing if OK was
        ' never clicked.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

#End Region

#End Region

End Class
End Namespace
