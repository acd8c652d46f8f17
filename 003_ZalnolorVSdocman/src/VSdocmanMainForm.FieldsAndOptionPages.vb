' Option-page event handlers for the main form. Some copy control values straight into
' SettingsState.CurrentPreferences, others only enable or disable dependent controls, and others
' fill path boxes from a file dialog or an automatic search. Every handler wraps its body in an
' empty Catch, so a failure leaves the page as it was and shows no error. The C# prefix handlers
' form a pair: TextChanged stores raw text on each keystroke, and Leave then normalizes it.
#Region "Imports"

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing
Imports System.Diagnostics
Imports System.Windows.Forms
Imports EnvDTE80
Imports VsWebSite
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Configuration
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.OLE.Interop
Imports System.Resources
Imports System.Security

#End Region

Partial Friend Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

#Region "Enums"

    ''' <summary>
    ''' Each level name maps to the integer of the same number, from 0 through 13.
    ''' </summary>
    Private Enum SubNodeLevel
        Level0 = 0
        Level1 = 1
        Level2 = 2
        Level3 = 3
        Level4 = 4
        Level5 = 5
        Level6 = 6
        Level7 = 7
        Level8 = 8
        Level9 = 9
        Level10 = 10
        Level11 = 11
        Level12 = 12
        Level13 = 13
    End Enum

#End Region

#Region "Controls"


#End Region

#Region "Class members"

    ''' <summary>
    ''' Mutable counters for a tree node visit; each one starts at zero.
    ''' </summary>
    Private Class SubNodesInfo
        ' Fields
        Friend FileCount As Integer = 0
        ''' <summary>
        ''' Each file or folder count has a checked counterpart, and the Total fields repeat the
        ''' same four counts as a separate set.
        ''' </summary>
        Friend CheckedFileCount As Integer = 0
        Friend FolderCount As Integer = 0
        Friend CheckedFolderCount As Integer = 0
        Friend TotalFileCount As Integer = 0
        Friend TotalCheckedFileCount As Integer = 0
        Friend TotalFolderCount As Integer = 0
        Friend TotalCheckedFolderCount As Integer = 0
    End Class

    ''' <summary>
    ''' Receives the node being visited together with the counter object it updates.
    ''' </summary>
    Private Delegate Sub NodeVisitor(ByVal node As TreeNode, ByVal subNodesInfo As SubNodesInfo)

#End Region

#Region "CSharp"

    Private Sub XmlPrefixTextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles XMLprefixBoxCs.TextChanged
        Try
            ' Stores the text unvalidated while typing, so the preference may briefly hold a
            ' prefix that the Leave handler will later replace.
            SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp = XMLprefixBoxCs.Text
        Catch
        End Try
    End Sub

    Private Sub XmlPrefixValidated(ByVal sender As Object, ByVal e As EventArgs) Handles XMLprefixBoxCs.Leave
        Try
            SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp = XMLprefixBoxCs.Text
            ' Trimming comes before the slash test, so a value such as "  ///  " is accepted as
            ' "///".
            SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp = VB.Trim(SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp)
            ' Any text not starting with "/" falls back to "///". This includes a box left blank
            ' or holding only spaces, since trimming leaves nothing to match.
            If Not SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp.StartsWith("/") Then
                XMLprefixBoxCs.Text = "///"
                SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp = "///"
            ElseIf SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp <> XMLprefixBoxCs.Text Then
                XMLprefixBoxCs.Text = SettingsState.CurrentPreferences.xmlCommentLinePrefixCsharp
            End If

        Catch
        End Try
    End Sub

#End Region

#Region "Diagrams"

    Private Sub BorderColorBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BorderColorBtn.Click
        Try
            Dim ColorDialog As ColorDialog = New ColorDialog
            ' The button's BackColor holds the chosen color itself, so the dialog opens on the
            ' current value.
            ColorDialog.Color = BorderColorBtn.BackColor
            ' A cancelled dialog leaves the stored color untouched.
            If Not ColorDialog.ShowDialog = DialogResult.OK Then
                Exit Sub
            End If
            BorderColorBtn.BackColor = ColorDialog.Color
        Catch
        End Try
    End Sub

    Private Sub BgColorButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BgColorButton.Click
        Try
            Dim ColorDialog As ColorDialog = New ColorDialog
            ColorDialog.Color = BgColorButton.BackColor
            If Not ColorDialog.ShowDialog = DialogResult.OK Then
                Exit Sub
            End If
            ' Like the border button, this button's own BackColor is where the selected background
            ' color lives.
            BgColorButton.BackColor = ColorDialog.Color
        Catch
        End Try
    End Sub

#End Region

#Region "Web help"

    Private Sub DisableIntervalControls()
        Label30.Enabled = False
        NumericUpDown1.Enabled = False
    End Sub

    Private Sub EnableIntervalControls()
        Label30.Enabled = True
        NumericUpDown1.Enabled = True
    End Sub

    ''' <summary>
    ''' Label30 and NumericUpDown1 are always switched together, following this check box.
    ''' </summary>
    Private Sub CheckBox38_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox38.CheckedChanged
        Try
            If CheckBox38.Checked Then
                EnableIntervalControls()
            Else
                DisableIntervalControls()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Both radio handlers run the same assignment, so GroupBox18 is correct whichever button
    ''' raised the event. It is enabled only when the modeless option is selected.
    ''' </summary>
    Private Sub ModalEditorRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ModalEditorRadio.CheckedChanged
        Try
            GroupBox18.Enabled = ModelessEditorRadio.Checked
        Catch
        End Try
    End Sub

    Private Sub ModelessEditorRadio_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ModelessEditorRadio.CheckedChanged
        Try
            GroupBox18.Enabled = ModelessEditorRadio.Checked
        Catch
        End Try
    End Sub

    Private Sub BtnBrowseHhcExe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnBrowseHhcExe.Click
        Try
            ' FileDialog is a form-level dialog shared by both browse buttons, so each handler
            ' resets Title and Filter before showing it.
            With FileDialog
                .Title = "Find hhc.exe"
                .Filter = "hhc.exe|hhc.exe"
                ' Pre-fills the dialog from a non-empty box, splitting a full path into its folder
                ' and file name.
                If HhcExeBox.Text.Length > 0 Then
                    Try
                        .InitialDirectory = Path.GetDirectoryName(HhcExeBox.Text)
                        .FileName = Path.GetFileName(HhcExeBox.Text)
                    Catch
                        ' The entered text is not a usable path; open the dialog without it.
                    End Try
                End If
                Dim _result As DialogResult = .ShowDialog
                ' The box is updated only when the dialog was not cancelled and a file name was
                ' returned.
                If Not (_result = DialogResult.Cancel) And (.FileName.Length <> 0) Then
                    HhcExeBox.Text = .FileName
                End If
            End With
        Catch
        End Try
    End Sub

    Private Sub BtnAutoFindHhcExe_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnAutoFindHhcExe.Click
        Try
            ' An empty result from the search is treated as "not found".
            Dim _fileName As String = Settings.SettingsBase.FindHhcPath
            If _fileName.Length = 0 Then
                Dim _progFiles As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                ' The hint is built from the machine's Program Files folder rather than a fixed
                ' drive path.
                VB.MsgBox("Hhc.exe was not found. You must have HTML Help Workshop installed. The file is usually located in" + ControlChars.NewLine + _
                     Path.Combine(_progFiles, "HTML Help Workshop\") + ControlChars.NewLine + "folder.", MsgBoxStyle.Exclamation, "Hhc.exe not found")
            Else
                HhcExeBox.Text = _fileName
            End If
        Catch
        End Try
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            ' Marks the clicked link as visited before launching it, so the colour changes even if
            ' the launch fails.
            LinkLabel2.Links(LinkLabel2.Links.IndexOf(e.Link)).Visited = True

            'Navigate to a URL.
            Process.Start(e.Link.LinkData.ToString())
        Catch
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        Try
            ' Reuses the shared dialog and follows the same pre-fill steps as the other browse
            ' handler.
            With FileDialog
                .Title = "Find HxComp.exe"
                .Filter = "HxComp.exe|HxComp.exe"
                If HxCompBox.Text.Length > 0 Then
                    Try
                        .InitialDirectory = Path.GetDirectoryName(HxCompBox.Text)
                        .FileName = Path.GetFileName(HxCompBox.Text)
                    Catch
                        ' The entered text is not a usable path; open the dialog without it.
                    End Try
                End If
                Dim _result As DialogResult = .ShowDialog
                ' Returns early on cancel or an empty name, so HxCompBox keeps its previous value.
                If (_result = DialogResult.Cancel) Or (VB.Len(.FileName) = 0) Then
                    Return
                End If
                HxCompBox.Text = .FileName
            End With
        Catch
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button3.Click
        Try
            ' As with the other auto-find, an empty string means no compiler was located and the
            ' message branch runs.
            Dim _fileName As String = Settings.SettingsBase.FindHxCompPath
            If _fileName.Length <> 0 Then
                HxCompBox.Text = _fileName
            Else
                Dim _progFiles As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                Dim _CommonpProgFiles As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)
                ' Offers two candidate folders, one under Program Files and one under Common
                ' Files.
                VB.MsgBox("HxComp.exe was not found. You must have Visual Studio 2005 SDK (or higher) installed. The file is usually located in" + ControlChars.NewLine + _
                     Path.Combine(_progFiles, "Visual Studio 2005 SDK\20XX.YY\VisualStudioIntegration\Archive\HelpIntegration\") + ControlChars.NewLine + "or" + ControlChars.NewLine + Path.Combine(_CommonpProgFiles, "Microsoft Shared\Help 2.0 Compiler\") + ControlChars.NewLine + "folder.", MsgBoxStyle.Exclamation, "HxComp.exe not found")
            End If
        Catch
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True

            'Navigate to a URL.
            Process.Start(e.Link.LinkData.ToString())
        Catch
        End Try
    End Sub

#End Region

#Region "Updates"

    Private Overloads Sub ButtonCheckUpdates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCheckUpdates.Click
        Try
            ' A new checker is created per click and given the live preferences object, not a copy
            ' taken from the form controls.
            Dim _updateChecker As UpdateChecker = New UpdateChecker
            _updateChecker.CheckForUpdatesNow(SettingsState.CurrentPreferences)
        Catch
        End Try
    End Sub

    Private Overloads Sub CheckBoxAutoUpdates_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxAutoUpdates.CheckedChanged
        Try
            ' The day interval and its two labels are only usable when automatic checks are turned
            ' on.
            NumericUpDownDays.Enabled = CheckBoxAutoUpdates.Checked
            Label10.Enabled = CheckBoxAutoUpdates.Checked
            Label14.Enabled = CheckBoxAutoUpdates.Checked
        Catch
        End Try
    End Sub

#End Region

End Class
