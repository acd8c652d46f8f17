' Shows a checked list of a code member's interesting links and returns the ones the user keeps.
' The constructor stores the member and adjusts font and scaling. Load fills and pre-checks the
' list from that member. OK turns each checked link into a list member item with a "T:" prefix and
' adds it to Result. Errors in load and OK are caught and dropped.
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports envDTE80
Imports Zalnolor.CommentEditor

Friend Class InterestLinks
    Implements Zalnolor.CommentEditor.IInterestingLinksDialog

    Private _result As ListMemberItemCollection
    Private _cm As CodeMember2


#Region "Properties"

    ''' <summary>
    ''' Load replaces this with a new empty collection and OK appends to it, so callers should read
    ''' it after ShowDialog returns.
    ''' </summary>
    Public Property Result() As ListMemberItemCollection Implements Zalnolor.CommentEditor.IInterestingLinksDialog.Result
        Get
            Return Me._result
        End Get
        Set(ByVal value As ListMemberItemCollection)
            Me._result = value
        End Set
    End Property

    Public Property LinkSource() As CodeMember2
        Get
            Return Me._cm
        End Get
        Set(ByVal value As CodeMember2)
            Me._cm = value
        End Set
    End Property

#End Region

    Public Sub New(ByVal cm As CodeMember2)

        InitializeComponent()

        Me.LinkSource = cm

        ' fixes the font size in all controls - if the system font size is set to 120dpi
        FormFontAndScaleFixer.FixFont(Me)

        ' fixes the scaling of all controls to 96 dpi, even if the system font is set to 120 dpi
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub
    ''' <summary>
    ''' Shadows hides Form.ShowDialog so that callers going through the interface get the base modal
    ''' dialog.
    ''' </summary>
    Public Shadows Function ShowDialog() As System.Windows.Forms.DialogResult Implements Zalnolor.CommentEditor.IInterestingLinksDialog.ShowDialog

        Return MyBase.ShowDialog()


    End Function

    Private Sub CancelButtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButtn.Click
        Try
            Me.Close()

        Catch

        End Try
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Try

            For Each item As DocReference In List1.CheckedItems

                Dim mItem As ListMemberItem = ListMemberConverter.ToListMemberItem(item)
                ' The "T:" prefix is added to every checked item, whatever kind of member it
                ' refers to.
                mItem.Fullname = "T:" & mItem.Fullname
                Result.Add(mItem)

            Next

            ' Setting DialogResult closes the modal form. If an exception occurs earlier, the form
            ' stays open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Catch

        End Try
    End Sub

    Private Sub InterestLinks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Result = New ListMemberItemCollection

            Dim inx As Integer
            List1.BeginUpdate()
            List1.DisplayMember = "ToStringAsInteresting"
            List1.Items.Clear()

            ' Sorting stays off while items are added and checked and is turned on only
            ' afterwards, so the list is sorted once.
            List1.Sorted = False

            For Each link As DocReference In LinkSource.GetInterestingLinks()
                link.UseRawText = True
                inx = List1.Items.Add(link)
            Next

            For inx = 0 To List1.Items.Count - 1
                List1.SetItemCheckState(inx, Windows.Forms.CheckState.Checked)
            Next

            List1.Sorted = True

        Catch
        Finally
            ' Placing EndUpdate in Finally matches BeginUpdate even when loading the links throws.
            List1.EndUpdate()

            List1.Refresh()
        End Try
    End Sub
End Class
