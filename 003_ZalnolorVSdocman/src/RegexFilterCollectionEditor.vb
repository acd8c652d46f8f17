''' <summary>
''' A user control that edits an ordered FilterCollection of RegexFilter items through a list box:
''' FillList loads the collection into the list, the Add, Edit and Delete buttons change the list,
''' and UpdateCollection rebuilds the collection from the list in display order. Filters are edited
''' one at a time in a modal RegexFilterEditor dialog. Exceptions in loading and in the button
''' handlers are caught and ignored, so a failed action leaves the list as it was at the point of
''' failure.
''' </summary>
Friend Class RegexFilterCollectionEditor
   Inherits System.Windows.Forms.UserControl

   Sub New()

      ' This call is required by the Windows Form Designer.
      InitializeComponent()
      'FIX FONT AND DPI SCALE
      FormFontAndScaleFixer.FixFont(Me)
      FormFontAndScaleFixer.FixDpiScale(Me)
   End Sub

    Private m_FilterCollection As FilterCollection
    ''' <summary>
    ''' Setting this reloads the list at once; with Nothing, the For Each in FillList throws and the
    ''' error is swallowed, leaving the list empty.
    ''' </summary>
    Friend Property FilterCollection() As FilterCollection
        Get
            Return m_FilterCollection
        End Get
        Set(ByVal value As FilterCollection)
            m_FilterCollection = value
            Try
                FillList()
            Catch
            End Try
        End Set
    End Property
    Private Sub RegexFilterCollectionEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            FillList()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Selects the first filter when there is one, so Edit and Delete start enabled for a non-empty
    ''' collection.
    ''' </summary>
    Private Sub FillList()
        ListBoxFilters.Items.Clear()
        Dim filter As RegexFilter
        For Each filter In FilterCollection
            ListBoxFilters.Items.Add(filter)
        Next
        If ListBoxFilters.Items.Count > 0 Then
            ListBoxFilters.SelectedIndex = 0
        End If
        UpdateButtons()
    End Sub
    ''' <summary>
    ''' Replaces the field with a new collection instead of changing the old one, so code holding
    ''' the previous collection object does not see later edits and must read the property again.
    ''' </summary>
    Private Sub UpdateCollection()
        m_FilterCollection = New FilterCollection
        Dim filter As RegexFilter
        For Each filter In ListBoxFilters.Items
            FilterCollection.Add(filter)

        Next
    End Sub
    Private Sub UpdateButtons()
        If ListBoxFilters.SelectedIndex >= 0 Then
            ButtonEdit.Enabled = True
            ButtonDelete.Enabled = True
        Else
            ButtonEdit.Enabled = False
            ButtonDelete.Enabled = False
        End If
    End Sub
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAdd.Click
        Try
            Dim filter As New RegexFilter
            Dim sel As Integer = ListBoxFilters.SelectedIndex
            ' With nothing selected, the new filter goes to the top of the list.
            If sel < 0 Then sel = 0
            ListBoxFilters.Items.Insert(sel, filter)
            ListBoxFilters.SelectedIndex = sel
            UpdateButtons()
            UpdateCollection()
            ' The function returns True for a cancelled dialog, and also when no item is selected
            ' or an exception occurs, so any of these removes the just-inserted blank filter.
            If EditSelectedFilter() Then
                DeleteSelectedFilter()
                UpdateButtons()
                UpdateCollection()
            End If
        Catch
        End Try
    End Sub
    Private Sub ButtonEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonEdit.Click
        Try
            EditSelectedFilter()
        Catch
        End Try
    End Sub
    Private Function EditSelectedFilter() As Boolean
        ' True is the default, so every path that does not finish the dialog counts as cancelled.
        EditSelectedFilter = True
        Try
            Dim sel As Integer = ListBoxFilters.SelectedIndex
            If sel >= 0 Then
                Dim editor As New RegexFilterEditor
                editor.Filter = CType(ListBoxFilters.SelectedItem, RegexFilter)
                editor.ShowDialog(FindForm)
                RefreshItem(ListBoxFilters, ListBoxFilters.SelectedItem)
                ListBoxFilters.Focus() ' hack for Enter event not called after modal dialog
                EditSelectedFilter = editor.Cancelled
            End If
        Catch
        End Try
    End Function
    ''' <summary>
    ''' Assigning an item back to its own slot makes the list box redraw its text after the filter
    ''' was edited; ClearSelected drops the selection, so the saved index is restored afterwards.
    ''' </summary>
    Private Sub RefreshItem(ByVal targetListBox As ListBox, ByVal itemValue As Object)
        Dim index As Integer
        Dim item As Integer = targetListBox.Items.IndexOf(itemValue)
        index = targetListBox.SelectedIndex
        targetListBox.BeginUpdate()
        Try
            targetListBox.ClearSelected()
            targetListBox.Items(item) = itemValue
            targetListBox.SelectedIndex = index
        Finally
            targetListBox.EndUpdate()
        End Try
    End Sub
    Private Sub ButtonDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        Try
            DeleteSelectedFilter()
        Catch
        End Try
    End Sub
    Private Sub DeleteSelectedFilter()
        Try
            Dim sel As Integer = ListBoxFilters.SelectedIndex
            If sel >= 0 Then
                ListBoxFilters.Items.RemoveAt(sel)
                ' Keeps the selection at the same position, or moves it to the new last item:
                ' deleting index 2 of 3 selects index 1, and deleting the only item sets -1, which
                ' clears the selection and disables Edit and Delete.
                If ListBoxFilters.Items.Count > sel Then
                    ListBoxFilters.SelectedIndex = sel
                Else
                    ListBoxFilters.SelectedIndex = sel - 1
                End If
                ListBoxFilters.Focus()
                UpdateButtons()
                UpdateCollection()
            End If
        Catch
        End Try
    End Sub
End Class
