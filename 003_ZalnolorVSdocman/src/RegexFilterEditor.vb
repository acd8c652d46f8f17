' Edits a RegexFilter through a clone, so the caller's object changes only when OK is pressed.
' Setting Filter keeps the original, clones it and fills the controls. Each control's change
' handler then writes straight into the clone, OK copies the clone onto the original, and Cancel
' only sets the flag read through Cancelled. The caller sets Filter before showing the form and
' reads Cancelled after it closes. Every handler swallows its exceptions silently.
#Region "Imports"

#End Region

Friend Class RegexFilterEditor

    Public Sub New()
        MyBase.new()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

#Region "Fields"

    Private workingFilter As RegexFilter
    Private originalFilter As RegexFilter
    ''' <summary>
    ''' Only the Cancel button sets this to True, so closing the form any other way leaves Cancelled
    ''' reporting False.
    ''' </summary>
    Private isCancelled As Boolean = False

#End Region

#Region "Properties"

    Friend Property Filter() As RegexFilter
        Get
            Return originalFilter
        End Get
        Set(ByVal Value As RegexFilter)
            originalFilter = Value
            ' The clone receives every edit, and originalFilter stays untouched until
            ' ButtonOK_Click copies the clone onto it.
            workingFilter = Value.Clone()
            Try
                Me.LoadFilterToControls()
            Catch
            End Try
        End Set
    End Property

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return isCancelled
        End Get
    End Property

#End Region

#Region "Overrides"

    Private Sub RegexFilterEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' If Filter was never set, workingFilter is Nothing here and the resulting exception
            ' is swallowed, leaving the controls blank.
            Me.LoadFilterToControls()
        Catch
        End Try
    End Sub

#End Region

#Region "Methods"

    Private Sub LoadFilterToControls()
        ' Setting these controls raises their change handlers, which write the same values back
        ' into workingFilter; the name comes back trimmed.
        Me.TextBoxName.Text = workingFilter.FilterName
        If Not workingFilter.IsInclude Then
            Me.RadioButtonExclude.Checked = True
        Else
            Me.RadioButtonInclude.Checked = True
        End If
        ' An InputKind other than these three leaves all three radio buttons as they were.
        Select Case workingFilter.InputFilter
            Case RegexFilter.InputKind.Fullname
                Me.RadioButtonName.Checked = True
            Case RegexFilter.InputKind.Signature
                Me.RadioButtonDeclaration.Checked = True
            Case RegexFilter.InputKind.SignatureAndComment
                Me.RadioButtonComments.Checked = True
        End Select
        Me.TextBoxRegex.Text = workingFilter.Condition.Pattern
    End Sub

#End Region

#Region "Events handlers"

    Private Sub TextBoxName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxName.TextChanged
        Try
            workingFilter.FilterName = Me.TextBoxName.Text.Trim
        Catch
        End Try
    End Sub

    Private Sub TextBoxRegex_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxRegex.TextChanged
        Try
            workingFilter.Condition.Pattern = Me.TextBoxRegex.Text
        Catch
        End Try
    End Sub

    Private Sub RadioButtonInclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonInclude.CheckedChanged
        Try
            workingFilter.IsInclude = Me.RadioButtonInclude.Checked
        Catch
        End Try
    End Sub

    Private Sub RadioButtonExclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonExclude.CheckedChanged
        Try
            ' Both handlers read RadioButtonInclude, so IsInclude always follows the Include
            ' button; for example, checking Exclude unchecks Include, which gives False.
            workingFilter.IsInclude = Me.RadioButtonInclude.Checked
        Catch
        End Try
    End Sub

    Private Sub RadioButtonName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonName.CheckedChanged
        Try
            ' CheckedChanged fires on the button losing the check as well as the one gaining it,
            ' so only the newly checked button sets InputFilter.
            If Me.RadioButtonName.Checked Then
                workingFilter.InputFilter = RegexFilter.InputKind.Fullname
            End If
        Catch
        End Try
    End Sub

    Private Sub RadioButtonDeclaration_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonDeclaration.CheckedChanged
        Try
            If Me.RadioButtonDeclaration.Checked Then
                workingFilter.InputFilter = RegexFilter.InputKind.Signature
            End If
        Catch
        End Try
    End Sub

    Private Sub RadioButtonComments_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButtonComments.CheckedChanged
        Try
            If Me.RadioButtonComments.Checked Then
                workingFilter.InputFilter = RegexFilter.InputKind.SignatureAndComment
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonTest.Click
        Try
            Using regexTester As New RegexTester
                ' The tester starts from the current pattern; writing its result back into
                ' TextBoxRegex raises TextBoxRegex_TextChanged, which updates the clone.
                regexTester.AppliedRegex = Me.TextBoxRegex.Text
                regexTester.ShowDialog()
                If Not regexTester.Cancelled Then
                    Me.TextBoxRegex.Text = regexTester.AppliedRegex
                End If
            End Using
        Catch
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' Me.Filter returns originalFilter, so the clone's values are written into the object
            ' the caller passed in.
            workingFilter.CopyTo(Me.Filter)
            Me.isCancelled = False
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            Me.isCancelled = True
            Me.Close()
        Catch
        End Try
    End Sub

#End Region

End Class
