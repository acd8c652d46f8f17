' Shows a UserTagList in a three-column ListView (name in angle brackets, label, empty-value text)
' and lets the user add, edit, delete and reorder its entries. Each change is made to the ListView
' items first. UpdateTagsFromListView then rebuilds mUserTags from those rows, so after any change
' the list returned by TagCollection matches the displayed order. Setting TagCollection and
' loading the form both refill the ListView. Selection changes and edits re-run UpdateButtons so
' the buttons match the selected row. Add and Edit collect field values through a modal
' UserTagEditor and apply them only when it was not cancelled.
Option Strict On

Friend Class UserTagCollectionEditor

    ''' <summary>
    ''' Holds the caller's list until the first change, then is replaced by a new list built from
    ''' the ListView, so callers must read TagCollection back rather than keep their original
    ''' reference.
    ''' </summary>
    Private mUserTags As UserTagList

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)

    End Sub

    Friend Property TagCollection() As UserTagList
        Get
            Return Me.mUserTags
        End Get
        Set(ByVal value As UserTagList)
            Me.mUserTags = value

            ' A Nothing list makes the fill loop throw after the ListView has been cleared; the
            ' exception is discarded.
            Try
                ' Fill the supplied collection of UserTags to the ListView:
                Me.FillListView()
            Catch
            End Try
        End Set
    End Property

    Private Sub UserTagCollectionEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Repeats the fill on Load so an assigned list is shown either way; if none was assigned,
        ' mUserTags is Nothing and the failure is swallowed.
        Try
            ' Fill the supplied collection of UserTags to the ListView:
            Me.FillListView()
        Catch

        End Try
    End Sub

    Private Sub FillListView()

        Me.ListViewTags.Items.Clear()
        For Each userTag As UserTag In Me.mUserTags
            ' Column 0 must keep the "<name>" form, because UpdateTagsFromListView and
            ' ButtonEdit_Click recover the name by dropping its first and last character.
            Dim lvi As ListViewItem = Me.ListViewTags.Items.Add("<" & userTag.Name & ">")
            lvi.SubItems.Add(userTag.Label)
            lvi.SubItems.Add(userTag.EmptyValueText)
        Next

        If Me.ListViewTags.Items.Count > 0 Then
            ' Starts with the first row selected; UpdateButtons below sets the button states for
            ' both the empty and the non-empty case.
            Me.ListViewTags.Items(0).Selected = True
            Me.ListViewTags.Select()
        End If

        Me.UpdateButtons()

    End Sub

    Private Sub UpdateTagsFromListView()

        ' ListViewTags changed, update mUserTags accordingly:
        Me.mUserTags = New UserTagList
        For Each lvi As ListViewItem In ListViewTags.Items
            ' Substring(1, Length - 2) strips the brackets, so "<user1>" (7 characters) gives
            ' Substring(1, 5) = "user1"; rows are read in display order, so row order becomes tag
            ' order.
            Dim userTag As New UserTag(lvi.SubItems(0).Text.Substring(1, lvi.SubItems(0).Text.Length - 2), _
                lvi.SubItems(1).Text, lvi.SubItems(2).Text)
            Me.mUserTags.AddTag(userTag)
        Next

    End Sub

    Private Sub UpdateButtons()

        ' Enable/disable buttons based on ListView selected item and its position:
        If ListViewTags.SelectedIndices.Count > 0 Then
            ButtonEdit.Enabled = True
            ButtonDelete.Enabled = True

            ' Only the first selected item decides the move buttons.
            Dim lvi As ListViewItem = ListViewTags.SelectedItems(0)
            ButtonMoveDown.Enabled = Me.CanMoveDown(lvi)
            ButtonMoveUp.Enabled = Me.CanMoveUp(lvi)
        Else
            ButtonEdit.Enabled = False
            ButtonDelete.Enabled = False
            ButtonMoveDown.Enabled = False
            ButtonMoveUp.Enabled = False
        End If

    End Sub

    Private Function CanMoveDown(ByVal item As ListViewItem) As Boolean

        ' Return True if item is not the last item

        If item IsNot Nothing AndAlso item.Index < item.ListView.Items.Count - 1 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Function CanMoveUp(ByVal item As ListViewItem) As Boolean

        ' Return True if item is not the first item

        If item IsNot Nothing AndAlso item.Index > 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub ButtonAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Try
            ' With nothing selected the new tag goes to the top; otherwise it is inserted at the
            ' selected index, pushing the selected row down.
            Dim selectedIndex As Integer = 0
            If ListViewTags.SelectedIndices.Count > 0 Then selectedIndex = ListViewTags.SelectedIndices(0)

            ' Defaults come from the position: with index 2 selected this proposes "user3" and
            ' "User Field 3", with empty value text.
            Dim userTag As New UserTag("user" & CStr(selectedIndex + 1), "User Field " & CStr(selectedIndex + 1), "")

            Dim oUserTagEditor As New UserTagEditor()
            oUserTagEditor.OriginalSettings = userTag
            oUserTagEditor.ShowDialog(Me.FindForm())
            ' The accepted values are read back from OriginalSettings after the dialog closes.
            If oUserTagEditor.Cancelled = False Then
                Dim lvi As ListViewItem = Me.ListViewTags.Items.Insert(selectedIndex, "<" & oUserTagEditor.OriginalSettings.Name & ">")
                lvi.SubItems.Add(oUserTagEditor.OriginalSettings.Label)
                lvi.SubItems.Add(oUserTagEditor.OriginalSettings.EmptyValueText)
                lvi.Selected = True
                ListViewTags.Select()

                Me.UpdateButtons()
                Me.UpdateTagsFromListView()
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEdit.Click
        Try
            Dim selectedIndex As Integer = 0
            If ListViewTags.SelectedIndices.Count > 0 Then
                selectedIndex = ListViewTags.SelectedIndices(0)
                Dim lvi As ListViewItem = Me.ListViewTags.Items(selectedIndex)

                ' Builds the tag from the displayed row text, not from mUserTags, so the editor
                ' starts from what the user sees.
                Dim userTag As New UserTag(lvi.SubItems(0).Text.Substring(1, lvi.SubItems(0).Text.Length - 2), _
                    lvi.SubItems(1).Text, lvi.SubItems(2).Text)

                Dim oUserTagEditor As New UserTagEditor()
                oUserTagEditor.OriginalSettings = userTag
                oUserTagEditor.ShowDialog(Me.FindForm())
                If oUserTagEditor.Cancelled = False Then
                    lvi.SubItems(0).Text = "<" & oUserTagEditor.OriginalSettings.Name & ">"
                    lvi.SubItems(1).Text = oUserTagEditor.OriginalSettings.Label
                    lvi.SubItems(2).Text = oUserTagEditor.OriginalSettings.EmptyValueText
                    lvi.Selected = True
                    ListViewTags.Select()

                    Me.UpdateTagsFromListView()
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveUp.Click
        Try
            If ListViewTags.SelectedIndices.Count > 0 Then
                Dim selectedIndex As Integer = ListViewTags.SelectedIndices(0)
                Dim lvi As ListViewItem = Me.ListViewTags.Items(selectedIndex)
                If Me.CanMoveUp(lvi) Then
                    ' selectedIndex is captured before removal, so re-inserting the same item at
                    ' selectedIndex - 1 moves it up one place, e.g. index 2 becomes index 1.
                    lvi.Remove()
                    Me.ListViewTags.Items.Insert(selectedIndex - 1, lvi)
                    lvi.Selected = True
                    ListViewTags.Select()

                    Me.UpdateButtons()
                    Me.UpdateTagsFromListView()
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveDown.Click
        Try
            If ListViewTags.SelectedIndices.Count > 0 Then
                Dim selectedIndex As Integer = ListViewTags.SelectedIndices(0)
                Dim lvi As ListViewItem = Me.ListViewTags.Items(selectedIndex)
                If Me.CanMoveDown(lvi) Then
                    lvi.Remove()
                    ' CanMoveDown guarantees selectedIndex + 1 is no more than the shortened
                    ' count: removing index 1 of 4 leaves 3 items, and inserting at 2 places it
                    ' after its former neighbour.
                    Me.ListViewTags.Items.Insert(selectedIndex + 1, lvi)
                    lvi.Selected = True
                    ListViewTags.Select()

                    Me.UpdateButtons()
                    Me.UpdateTagsFromListView()
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        Try
            If ListViewTags.SelectedIndices.Count > 0 Then
                Dim selectedIndex As Integer = ListViewTags.SelectedIndices(0)
                ListViewTags.Items.RemoveAt(selectedIndex)
                ' Deleting the last row selects the new last row (3 rows, delete index 2, select
                ' index 1); deleting the only row leaves nothing selected; otherwise the row that
                ' slid into the same index is selected.
                If (selectedIndex >= ListViewTags.Items.Count) Then
                    If (ListViewTags.Items.Count > 0) Then
                        ListViewTags.Items(selectedIndex - 1).Selected = True
                    End If
                Else
                    ListViewTags.Items(selectedIndex).Selected = True
                End If
                ListViewTags.Select()

                Me.UpdateButtons()
                Me.UpdateTagsFromListView()
            End If
        Catch
        End Try
    End Sub

    Private Sub ListViewTags_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewTags.SelectedIndexChanged
        Try
            ' Enable/disable buttons based on item order and selection status:
            Me.UpdateButtons()

        Catch

        End Try
    End Sub

    Private Sub ListViewTags_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewTags.Resize
        Try
            ' Each of the first two columns gets a third of the control width (600 px gives 200
            ' each), and a width of -2 lets the last column size itself to the remaining space.
            Me.ListViewTags.Columns(0).Width = CInt(Me.ListViewTags.Width / 3)
            Me.ListViewTags.Columns(1).Width = CInt(Me.ListViewTags.Width / 3)
            Me.ListViewTags.Columns(2).Width = -2
        Catch
        End Try
    End Sub
End Class
