' Declares shell package GUIDs, a copy of solution property IDs from the shell interop, and the
' interface used to fetch tool windows by GUID.
#Region "Imports"

Imports System.Runtime.InteropServices

#End Region 'Imports

#Region "Global components"

Namespace VsIntegration

    Friend Class VsShellIds

        Public Const PackageGuid As String = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
        Public Const PackageUiGuid As String = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"

#Region "Enums copied from VS shell interop"

        ''' <summary>
        ''' Values count downward, and VSPROPID_FIRST4 equals the lowest member, -8036.
        ''' </summary>
        Public Enum __VSPROPID4
            VSPROPID_NoFrameworkDialogState = -8028
            VSPROPID_IsInBackgroundIdleLoadProjectBatch = -8029
            VSPROPID_IsInSyncDemandLoadProjectBatch = -8030
            VSPROPID_IsSolutionFullyLoaded = -8031
            VSPROPID_BaseSolutionExplorerCaption = -8032
            VSPROPID_SolutionExplorerCaptionSuffix = -8033
            VSPROPID_SolutionExplorerCaption = -8034
            VSPROPID_AddNewProjectAsSibling = -8035
            VSPROPID_ActiveSolutionLoadManager = -8036
            VSPROPID_FIRST4 = -8036
        End Enum

#End Region

    End Class

End Namespace

Namespace Vs.Dte

    Public Interface IToolWindowProvider

#Region "Methods"

        ''' <summary>
        ''' ToolWindowProvider returns the window and sets userControl to its hosted editor, or
        ''' returns Nothing for both when the GUID is not the editor's.
        ''' </summary>
        Function GetToolWindow(ByVal toolWindowGuid As System.Guid, ByRef userControl As Object) As EnvDTE.Window

#End Region 'Methods


    End Interface

End Namespace

#End Region 'Global components
