' Edits a comment rule in a modal form so the caller's rule only receives the changes when OK is
' clicked. Setting Rule keeps the caller's object and a Clone of it, then fills the controls
' through LoadRule, which the Load event runs again. Each text box change is written straight into
' the clone, OK copies the clone back with CopyTo, and Cancel only raises the flag read through
' Cancelled. The two test buttons open a RegexTester on one condition pattern and write it back
' unless that dialog was cancelled.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.OLE.Interop
Imports Zalnolor.CommentEditor2

Friend Class CommentRuleEditor
    Inherits System.Windows.Forms.Form

    Private workingRule As CommentRule
    Private originalRule As CommentRule
    ''' <summary>
    ''' Stays False when the form closes through OK, so a caller treats Not Cancelled as accepted.
    ''' </summary>
    Private isCancelled As Boolean = False

    Public Property Rule() As CommentRule
        Get
            Return originalRule
        End Get
        Set(ByVal Value As CommentRule)
            originalRule = Value
            ' Rule must be set before the form loads; otherwise workingRule is Nothing and
            ' LoadRule throws, and that error is swallowed.
            workingRule = Value.Clone()
            Try
                LoadRule()
            Catch
            End Try
        End Set
    End Property

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return isCancelled
        End Get
    End Property

    Public Sub New()
        InitializeComponent()

        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)

        ' With no control box, OK and Cancel are the intended ways to close, so Cancelled matches
        ' the button pressed.
        Me.ControlBox = False
    End Sub

    Private Sub CommentRuleEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            LoadRule()
        Catch
        End Try
    End Sub

    Private Sub LoadRule()
        NameTextBox.Text = workingRule.Name
        LabelNameCond.Text = workingRule.NameCondition.DisplayName & ":"
        LabelNameCond.Enabled = workingRule.NameCondition.Enabled
        TextBoxNameCond.Text = workingRule.NameCondition.Pattern
        TextBoxNameCond.Enabled = workingRule.NameCondition.Enabled
        LabelTypeCond.Text = workingRule.TypeCondition.DisplayName & ":"
        LabelTypeCond.Enabled = workingRule.TypeCondition.Enabled
        TextBoxTypeCond.Text = workingRule.TypeCondition.Pattern
        TextBoxTypeCond.Enabled = workingRule.TypeCondition.Enabled
        TextBoxTemplate.Text = workingRule.CommentTemplate
        ' A protected rule keeps its name fixed, but its template stays editable; nothing here
        ' re-enables these controls for a later rule.
        If workingRule.IsProtected Then
            Label1.Enabled = False
            NameTextBox.Enabled = False
            GroupBox1.Enabled = False
        End If

        ' Both pattern boxes start at the right edge of the wider label and keep their own right
        ' edge, e.g. label ends at 120, box Left 100 Width 200 becomes Left 120 Width 180, so
        ' running this twice changes nothing.
        Dim dWidth As Integer = LabelNameCond.Left + LabelNameCond.Width
        Dim dTypeWidth As Integer = LabelTypeCond.Left + LabelTypeCond.Width
        If dTypeWidth > dWidth Then
            dWidth = dTypeWidth
        End If
        TextBoxNameCond.Width = TextBoxNameCond.Left + TextBoxNameCond.Width - dWidth
        TextBoxNameCond.Left = dWidth

        TextBoxTypeCond.Width = TextBoxTypeCond.Left + TextBoxTypeCond.Width - dWidth
        TextBoxTypeCond.Left = dWidth
    End Sub

    Private Sub NameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        Try
            ' These handlers also fire when LoadRule sets the text, which just writes the same
            ' value back into the clone.
            workingRule.Name = NameTextBox.Text
        Catch
        End Try
    End Sub

    Private Sub TextBoxNameCond_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxNameCond.TextChanged
        Try
            workingRule.NameCondition.Pattern = TextBoxNameCond.Text
        Catch
        End Try
    End Sub

    Private Sub TextBoxTypeCond_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTypeCond.TextChanged
        Try
            workingRule.TypeCondition.Pattern = TextBoxTypeCond.Text
        Catch
        End Try
    End Sub

    Private Sub TextBoxTemplate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTemplate.TextChanged
        Try
            workingRule.CommentTemplate = TextBoxTemplate.Text
        Catch
        End Try
    End Sub

    Private Sub CommentMacroSelector1_MacroSelected(ByVal Macro As String) Handles CommentMacroSelector1.MacroSelected
        Try
            ' Inserts the macro at the caret, replacing any selected text in the template.
            TextBoxTemplate.SelectedText = Macro
            TextBoxTemplate.Focus()
        Catch
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' Rule returns the caller's original object, so the edits made on the clone land
            ' there.
            workingRule.CopyTo(Rule)
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            isCancelled = True
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonTest1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTest1.Click
        Try
            Dim dlg As New RegexTester
            dlg.AppliedRegex = TextBoxNameCond.Text
            dlg.ShowDialog()
            ' Assigning the text raises TextBoxNameCond_TextChanged, which updates the clone's
            ' name pattern.
            If Not dlg.Cancelled Then
                TextBoxNameCond.Text = dlg.AppliedRegex
            End If
            dlg.Dispose()
        Catch
        End Try
    End Sub

    Private Sub ButtonTest2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTest2.Click
        Try
            Dim dlg As New RegexTester
            dlg.AppliedRegex = TextBoxTypeCond.Text
            dlg.ShowDialog()
            ' Works like the name test, but feeds the result back into the type pattern.
            If Not dlg.Cancelled Then
                TextBoxTypeCond.Text = dlg.AppliedRegex
            End If
            dlg.Dispose()
        Catch
        End Try
    End Sub
End Class
