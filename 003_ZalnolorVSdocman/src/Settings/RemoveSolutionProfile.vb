' Runs a dialog that lists every solution profile except "default" and deletes the one the user
' picks after asking to confirm. RefreshProfileList rebuilds the sorted list both on load and
' after each deletion. The name of the active profile is read before the deletion and written back
' afterwards only if that profile still exists.
Namespace Settings
Friend Class RemoveSolutionProfile

    Friend ReadOnly Property ProfileStore() As SolutionProfileStore
        Get
            Return _profileStore
        End Get
    End Property
    Private _profileStore As SolutionProfileStore

    Public Sub New(ByVal profileStore As SolutionProfileStore)
        MyBase.New()
        InitializeComponent()
        _profileStore = profileStore
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub RemoveSolutionProfile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            RefreshProfileList()
        Catch
        End Try
    End Sub

    Private Sub RefreshProfileList()
        ' Update the list of profiles
        Dim ArrList As New ArrayList
        ' "default" is left out of the list, so it cannot be picked for removal.
        For Each Solution_profile As String In ProfileStore.GetProfileNames()
            If Solution_profile = "default" Then
                Continue For
            Else
                ArrList.Add(Solution_profile)
            End If
        Next
        ArrList.Sort()
        ProfilesListBox.Items.Clear()
        For i As Integer = 0 To ArrList.Count - 1
            ProfilesListBox.Items.Add(ArrList(i))
        Next
        ' When only "default" exists, the list is empty and setting index 0 throws. The empty
        ' Catch blocks of both callers swallow that exception.
        ProfilesListBox.SelectedIndex = 0
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub RemoveBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveBtn.Click
        Try
            ' The text of the selected item is used, which is an empty string when nothing is
            ' selected.
            Dim solution_profile As String = Me.ProfilesListBox.Text
            ' Button2 makes "No" the default answer, so pressing Enter does not delete anything.
            Dim result As DialogResult = MessageBox.Show("Are you sure you want to delete " & solution_profile & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            If result = DialogResult.Yes Then
                Dim str_current_profile As String = ProfileStore.GetActiveProfileName()
                ' remove profile
                ProfileStore.DeleteProfile(solution_profile)
                ' If the deleted profile was the active one, it no longer exists, so the active
                ' name is not set again.
                If ProfileStore.ProfileExists(str_current_profile) Then
                    ProfileStore.SetActiveProfileName(str_current_profile)
                End If
                ' update list of profiles
                RefreshProfileList()
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
