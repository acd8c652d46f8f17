' Dialog that lists the project's profiles in sorted order, leaving out the reserved "default",
' and deletes the selected one after a Yes/No confirmation whose default button is No. After a
' deletion, the list is rebuilt from the settings manager so it matches the stored profiles.
Namespace Settings
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Naming", "CA1726")> _
Friend Class RemoveProjectProfile
    Inherits System.Windows.Forms.Form

    Public Sub New(projSettingsMgr As ProjectSettings2)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_projSettingsMgr = projSettingsMgr

        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private ReadOnly Property m_projSettingsMgr() As ProjectSettings2

    Private Sub RemoveProjectProfile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FillListBox()
        Catch
        End Try
    End Sub

    Private Sub FillListBox()
        Dim arr As New ArrayList
        For Each profile As String In m_projSettingsMgr.GetProfileNames
            If profile = "default" Then
                'do not list the reserved profile
                Continue For
            End If
            arr.Add(profile)
        Next
        arr.Sort()
        ProfilesListBox.Items.Clear()
        For i As Integer = 0 To arr.Count - 1
            ProfilesListBox.Items.Add(arr(i))
        Next
        ' The first sorted profile is preselected, so Remove acts on it unless the user chooses
        ' another.
        ProfilesListBox.SelectedIndex = 0
    End Sub

    Private Sub RemoveBtn_Click(sender As Object, e As EventArgs) Handles RemoveBtn.Click
        Try
            ' The profile to delete is taken from the list box text, meaning the currently
            ' selected name.
            Dim profile As String = ProfilesListBox.Text

            Dim res As DialogResult = MessageBox.Show("Are you sure you want to delete " & profile & "?", _
                Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If res = Windows.Forms.DialogResult.Yes Then
                m_projSettingsMgr.DeleteProfile(profile)
                ' Refilling selects index 0 again, so after a deletion the first remaining profile
                ' becomes the selection.
                FillListBox()
            End If
        Catch
        End Try
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As EventArgs) Handles CloseBtn.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

End Class
End Namespace
