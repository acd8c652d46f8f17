Friend Class UserTagEditor

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' If OriginalSettings was never set, _tag is Nothing, the error is swallowed and the fields
    ''' stay as the designer left them.
    ''' </summary>
    Private Sub UserTagEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Load_tag_properties()
        Catch
        End Try
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Zalnolor.VSdocman.FormFontAndScaleFixer.FixFont(Me)
        Zalnolor.VSdocman.FormFontAndScaleFixer.FixDpiScale(Me)

    End Sub

#End Region

    ''' <summary>
    ''' Working copy that all edits go to; the original changes only on OK.
    ''' </summary>
    Private _tag As UserTag
    ''' <summary>
    ''' Gets or sets the user tag edited in this dialog. The dialog works on a copy of it.
    ''' </summary>
    Friend Property OriginalSettings() As UserTag
        Get
            Return _originalSettings
        End Get
        Set(ByVal value As UserTag)
            _originalSettings = value
            ' The value must not be Nothing, because it is cloned.
            _tag = value.Clone()
            Try
                Load_tag_properties()
            Catch
            End Try
        End Set
    End Property

    Private _originalSettings As UserTag

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return _cancelled
        End Get
    End Property

    Private _cancelled As Boolean = False


    Private Sub Load_tag_properties()
        TextBoxTagName.Text = _tag.Name
        TextBoxHeading.Text = _tag.Label
        TextBoxEmptyValueText.Text = _tag.EmptyValueText
    End Sub

    Private Sub TextBoxTagName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxTagName.Leave
        Try
            ' A blank name restores the previous one. Any other name is sanitized, and a name made
            ' only of disallowed characters, such as "!!", also restores the previous one.
            If TextBoxTagName.Text.Trim().Length = 0 Then
                TextBoxTagName.Text = _tag.Name
            Else
                TextBoxTagName.Text = GetValidXmlName(TextBoxTagName.Text)
                If TextBoxTagName.Text.Length = 0 Then TextBoxTagName.Text = _tag.Name
            End If
            _tag.Name = TextBoxTagName.Text
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Removes all invalid characters from XML element name.
    ''' </summary>
    Private Function GetValidXmlName(ByVal value As String) As String
        ' For example, "  my tag!" becomes "my-tag". Any Unicode letter or digit is accepted,
        ' but digits and hyphens are dropped until the first letter or underscore.
        Dim result As String = String.Empty
        'spaces are replaced with hyphens
        value = value.Trim().Replace(" ", "-")

        For Each ch As Char In value
            'allowed characters
            If (Char.IsLetter(ch) OrElse ch = "_"c OrElse (result.Length > 0 AndAlso (Char.IsDigit(ch) OrElse ch = "-"c))) Then
                result += ch
            End If
        Next
        Return result
    End Function

    Private Sub TextBoxHeading_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxHeading.TextChanged
        Try
            _tag.Label = TextBoxHeading.Text
        Catch
        End Try
    End Sub

    Private Sub TextBoxEmptyValueText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxEmptyValueText.TextChanged
        Try
            _tag.EmptyValueText = TextBoxEmptyValueText.Text
        Catch
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Try
            ' The working copy is written into the caller's object in place, so the caller sees
            ' changes only after OK.
            _tag.CopyTo(OriginalSettings)
            _cancelled = False
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Try
            _cancelled = True
            Me.Close()
        Catch
        End Try
    End Sub
End Class
