' Creates the comment editor tool window on demand and hands it out by GUID. GetToolWindow checks
' the requested GUID against the editor constant before calling GetEditorWindow. GetEditorWindow
' builds the window through the DTE and caches the window and its CommentEditorCtl in fields.
' Later calls reuse that pair while both fields are set.
#Region "Imports"

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Diagnostics.CodeAnalysis

Imports System.Runtime.InteropServices
Imports Zalnolor.CommentEditor
Imports Zalnolor.Controls
Imports Zalnolor.VSdocman.Vs.Dte
Imports EnvDTE
Imports EnvDTE80

#End Region 'Imports

Friend Class ToolWindowProvider

    Implements IToolWindowProvider

#Region "Private fields"

    Private ReadOnly addIn As AddIn
    Private toolWindow As Window

    'this window instance is bound to EnvDTE.Window object - it cannot be changed
    Private WithEvents editor As CommentEditorCtl

#End Region 'Private fields

#Region "Constructors"

    ''' <summary>
    ''' The add-in is required because window creation reads its DTE and passes it to
    ''' CreateToolWindow2.
    ''' </summary>
    Public Sub New(ByVal addin As AddIn)
        If addin Is Nothing Then
            Throw New ArgumentNullException("addin")
        End If
        Me.addIn = addin
    End Sub

#End Region 'Constructors

#Region "Methods"

    Public Function GetToolWindow(ByVal toolWindowGuid As Guid, ByRef userControl As Object) As Window Implements IToolWindowProvider.GetToolWindow
        Dim editorGuid As Guid = New Guid(Constants.GUID_EDITOR_TOOL_WINDOW_PERSISTANCE_STRING)

        If toolWindowGuid.Equals(editorGuid) Then
            Return Me.GetEditorWindow(userControl)
        End If

        ' Any other GUID clears the ByRef control, so the caller gets no control for a window this
        ' provider does not build.
        userControl = Nothing
        Return Nothing
    End Function

    Private Function GetEditorWindow(ByRef userControl As [Object]) As Window

        Dim wndGuid As Guid = New Guid(Constants.GUID_EDITOR_TOOL_WINDOW_PERSISTANCE_STRING)
        Dim defaultInterfaceGuid As Guid = wndGuid
        ' The "B" format wraps the GUID in braces, which is the string form passed as the window
        ' GUID.
        Dim wndGuidStr As String = defaultInterfaceGuid.ToString("B")

        Dim asm As Reflection.Assembly = Reflection.Assembly.GetAssembly(GetType(CommentEditorCtl))
        Dim assemblyPath As String = asm.Location
        Dim userControlClassFullName As String = "Zalnolor.CommentEditor.CommentEditorCtl"
        Dim frameWindowCaption As String = "Comment Editor"

        Dim dte As DTE = Me.addIn.DTE
        Dim userControlAutomation As Object = Nothing

        ' Or evaluates both sides, so a window is created when either cached value is missing.
        If Me.toolWindow Is Nothing Or Me.editor Is Nothing Then
            Try
                Me.toolWindow = CType(dte.Windows, Windows2) _
                    .CreateToolWindow2(Me.addIn, assemblyPath, userControlClassFullName, _
                                        frameWindowCaption, wndGuidStr, userControlAutomation)

            Catch
                ' A failed first attempt is retried once with the same arguments, and a second
                ' failure propagates to the caller.
                Me.toolWindow = CType(dte.Windows, Windows2) _
                    .CreateToolWindow2(Me.addIn, assemblyPath, userControlClassFullName, _
                                        frameWindowCaption, wndGuidStr, userControlAutomation)
            End Try

            'UserControl is assigned only if new window was created
            If userControlAutomation IsNot Nothing Then
                ' When no control comes back, editor stays Nothing, so the next call tries to
                ' create the window again.
                Me.editor = CType(userControlAutomation, CommentEditorCtl)
                Me.editor.EditorTitle = "Comment Editor"

                ' The tab icon resources are looked up under this class's namespace followed by
                ' ".vsdocman".
                ButtonFaceHelper.SetTabPictureFromResources(Me.GetType().Namespace & ".vsdocman", "program_editor_16.bmp", "program_editor_mask_16.bmp", Me.toolWindow)
            End If
        End If

        userControl = Me.editor

        Return Me.toolWindow
    End Function

#End Region 'Methods

End Class
