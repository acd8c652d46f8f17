' Shows a list view whose selected row has a drop-down for choosing a profile in its second
' column. The combo sits inside a panel that is hosted on the parent form, and PlaceCombo lays
' that panel over the selected item's second subitem. Any change to selection, arrow keys,
' scrolling or column resizing through the header runs PlaceCombo again. Picking a value writes it
' into the subitem and raises SelectedProfileChanged with the previous text. OnCreateControl must
' have put the panel on the form first, because placement uses coordinates relative to that form.
Namespace Settings.Gui

    Friend Class ProfileListView

        Public Delegate Sub SelectedProfileChangedEventHandler(ByVal sender As Object, ByVal e As EventArgs, ByVal oldValue As String)

        Public Event SelectedProfileChanged As SelectedProfileChangedEventHandler

        ''' <summary>
        ''' WndProc reads these notification codes. Each A and W pair is the ANSI and Unicode form
        ''' of the same header notification, and both are handled alike.
        ''' </summary>
        Private Const WM_NOTIFY As Integer = &H4E
        Private Const HDN_BEGINTRACKA As Integer = -306
        Private Const HDN_BEGINTRACKW As Integer = -326
        Private Const HDN_ENDTRACKA As Integer = -307
        Private Const HDN_ENDTRACKW As Integer = -327
        Private Const HDN_ITEMCHANGINGA As Integer = -300
        Private Const HDN_TRACKA As Integer = -308
        Private Const HDN_TRACKW As Integer = -328
        Private Const HDN_ITEMCHANGEDA As Integer = -301
        Private Const HDN_ITEMCHANGEDW As Integer = -321
        Private Const WM_VSCROLL As Integer = &H115
        Private Const WM_HSCROLL As Integer = &H114
        Private Const SB_HORZ As Integer = 0
        Private Const SB_VERT As Integer = 1
        Private Const CB_SETITEMHEIGHT As Integer = &H153

        ' The subitem whose value is edited by the combo.
        Private currentSubItem As ListViewItem.ListViewSubItem

        Private Declare Function GetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer

        Private Declare Auto Function SendMessage Lib "user32.dll" _
            (ByVal hwnd As IntPtr, ByVal wMsg As Integer, _
            ByVal wParam As Integer, ByVal lParam As Integer) As Integer

        Public Sub New()

            MyBase.New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call
            FormFontAndScaleFixer.FixFont(Me)

            FormFontAndScaleFixer.FixDpiScale(Me)

        End Sub

        ''' <summary>
        ''' The horizontal scroll position, which PlaceCombo subtracts so the combo moves left as
        ''' the list scrolls right.
        ''' </summary>
        Public ReadOnly Property ScrollPosition() As Integer
            Get
                Return GetScrollPos(Me.Handle, SB_HORZ)
            End Get
        End Property

        ''' <summary>
        ''' The distance from the first item's top to the top item's top, for example 20 - (-40) =
        ''' 60 after scrolling. It falls back to 0 when the list is empty or TopItem is Nothing.
        ''' </summary>
        Public ReadOnly Property TopItemOffset() As Integer
            Get
                Dim GWL_VSCROLL_POSITION As Integer
                Try
                    GWL_VSCROLL_POSITION = Me.TopItem.Bounds.Top - (Me.Items(0).Bounds.Top)
                Catch
                    GWL_VSCROLL_POSITION = 0
                End Try
                Return GWL_VSCROLL_POSITION
            End Get
        End Property

        ''' <summary>
        ''' Takes the combo out of the list view's own children and puts it in ComboPanel. It then
        ''' hosts the panel on the parent form and does a first placement.
        ''' </summary>
        Protected Overrides Sub OnCreateControl() 'call on control creation

            'Restore combo control
            Try
                ' If combo is not part of the control, there is an exception
                Me.Controls.Remove(ProfilesComboBox)
            Catch
            End Try

            'Place combo control on the panel
            ComboPanel.Controls.Add(ProfilesComboBox)

            InplaceEditControlAdd()
            PlaceCombo()

        End Sub

        Private Sub InplaceEditControlAdd()
            ' Make sure that the control does not get added twice
            Try
                If Not ParentForm.Controls.Contains(ProfilesComboBox) Then ParentForm.Controls.Add(ComboPanel)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the container control only when it is a ContainerControl, otherwise Nothing.
        ''' Callers wrap their use in Try, so a missing container leaves the combo unplaced instead
        ''' of throwing.
        ''' </summary>
        Private Function ParentForm() As ContainerControl

            Dim parent As Object = Me.GetContainerControl

            If TypeOf parent Is ContainerControl Then Return CType(parent, ContainerControl)

            Return Nothing

        End Function

        ''' <summary>
        ''' Column tracking, column changes and scrolling all move the second column's rectangle, so
        ''' the combo is placed again. Every message still goes on to the base window procedure
        ''' afterwards.
        ''' </summary>
        Protected Overrides Sub WndProc(ByRef m As Message)

            Select Case m.Msg

                Case WM_NOTIFY

                    'Info about WM_NOTIFY
                    'http://msdn.microsoft.com/library/default.asp?url=/library/en-us/winui/winui/windowsuserinterface/windowing/header/aboutheaders.asp

                    ' Some of the listview's messages are notifications that are sent via Wm_Notify - where the LParam of
                    ' the message is a pointer to a NMHDR structure whose code value defines which type of notification
                    ' has been sent.

                    Dim nmhdr As NotifyHeader = CType(m.GetLParam(GetType(NotifyHeader)), NotifyHeader)

                    Select Case nmhdr.code

                        ' Starting a column drag needs no move. Tracking, ending the drag and item
                        ' changes each place the combo again.
                        Case HDN_BEGINTRACKA, HDN_BEGINTRACKW
                        Case HDN_ENDTRACKA, HDN_ENDTRACKW
                            PlaceCombo()
                        Case HDN_TRACKA, HDN_TRACKW
                            PlaceCombo()
                        Case HDN_ITEMCHANGEDA, HDN_ITEMCHANGEDW
                            PlaceCombo()
                    End Select

                Case WM_VSCROLL, WM_HSCROLL
                    PlaceCombo()

            End Select
            MyBase.WndProc(m)

        End Sub

        ''' <summary>
        ''' A wParam of -1 sets the height of the selection field rather than of the list entries.
        ''' The Refresh repaints the combo at the new size.
        ''' </summary>
        Private Sub SetComboItemHeight(ByVal comboBox As ComboBox, ByVal value As Integer)
            ' Use a windows message to set the height of the combobox selection field
            SendMessage(comboBox.Handle, CB_SETITEMHEIGHT, -1, value)
            comboBox.Refresh()
        End Sub

        ''' <summary>
        ''' Left hands focus back to the list. Up is swallowed while the list is closed, so it
        ''' cannot change the selection. Space or Down opens a closed list. Right is swallowed.
        ''' Paging keys keep their default behaviour.
        ''' </summary>
        Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ProfilesComboBox.KeyDown
            Try
                Select Case e.KeyCode
                    Case Keys.Left
                        Me.Focus()
                        e.Handled = True
                    Case Keys.Up
                        If Not ProfilesComboBox.DroppedDown Then e.Handled = True
                    Case Keys.Space, Keys.Down
                        If ProfilesComboBox.DroppedDown Then Exit Select
                        ProfilesComboBox.DroppedDown = True
                        e.Handled = True
                    Case Keys.Right
                        e.Handled = True
                    Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home
                    Case Else
                        ' Do Nothing
                End Select
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' If the subitem shows "Default" and the user picks "Custom", the subitem becomes "Custom"
        ''' and handlers receive oldValue "Default". When no subitem has been placed yet, the
        ''' exception is swallowed and no event is raised.
        ''' </summary>
        Private Sub ProfilesComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfilesComboBox.SelectedIndexChanged

            Try
                Dim oldValue As String = CurrentSubItem.Text

                CurrentSubItem.Text = ProfilesComboBox.Text

                RaiseEvent SelectedProfileChanged(sender, e, oldValue)
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' BeginUpdate and EndUpdate bracket the whole placement. EndUpdate sits outside the Try,
        ''' so it still runs when placement fails.
        ''' </summary>
        Private Sub PlaceCombo(ByVal listViewItem As ListViewItem)

            ' Begin updating the listview contents.
            BeginUpdate()

            Try

                If Not (listViewItem Is Nothing) Then

                    CurrentSubItem = listViewItem.SubItems(1)

                    ' Takes the second column's cell. With column widths 120 and 200 and a row
                    ' height of 17, the rectangle is X 121, width 199, height 16.
                    Dim clientRect As Rectangle = listViewItem.Bounds
                    clientRect.X = Columns(0).Width + 1
                    clientRect.Width = Columns(1).Width - 1
                    clientRect.Height -= 1

                    ' Setting the item height to 1 lets the combo's frame be measured. The combo
                    ' is then shifted up and left by half that border and widened by it, so the
                    ' panel clips the combo's own frame. For example, a border of 4 gives Left -2,
                    ' Top -2 and Width +4.
                    SetComboItemHeight(ProfilesComboBox, 1)
                    Dim border As Integer = ProfilesComboBox.ClientSize.Height - 1
                    ProfilesComboBox.Bounds = clientRect
                    ProfilesComboBox.Left = -1 * CInt(border / 2)
                    ProfilesComboBox.Top = -1 * CInt(border / 2)
                    ProfilesComboBox.Width += border
                    SetComboItemHeight(ProfilesComboBox, clientRect.Height)

                    ' After the scroll shift, the cell is clipped to the part of the client area
                    ' at or below the top item. This keeps the panel off the column header when
                    ' the row is partly scrolled out.
                    clientRect.X -= ScrollPosition

                    Dim listViewMask As Rectangle = ClientRectangle
                    listViewMask.Y = TopItem.Bounds.Top
                    listViewMask.Height -= TopItem.Bounds.Top

                    clientRect.Intersect(listViewMask)

                    ' Converts from list coordinates to parent form coordinates through screen
                    ' points. If the form's client origin is on screen at (100,100) and the list's
                    ' at (110,150), the offset (10,50) is added.
                    Dim location As Point = Me.ParentForm.PointToScreen(New Point(ParentForm.ClientRectangle.X, ParentForm.ClientRectangle.Y))
                    Dim screenPoint As Point = Me.PointToScreen(New Point(ClientRectangle.X, ClientRectangle.Y))

                    clientRect.X = clientRect.X + (screenPoint.X - location.X)
                    clientRect.Y = clientRect.Y + (screenPoint.Y - location.Y)

                    ' The panel is hidden while it moves and while its text is synced with the
                    ' subitem. It is then shown on top, because it is a sibling that overlaps the
                    ' list.
                    ComboPanel.Visible = False
                    ComboPanel.Bounds = clientRect
                    ProfilesComboBox.Text = CurrentSubItem.Text
                    ComboPanel.Visible = True
                    ComboPanel.BringToFront()
                    ProfilesComboBox.Visible = True
                End If

            Catch
            End Try

            EndUpdate()
        End Sub

        ''' <summary>
        ''' Places the combo over the first selected item. With no selection the index throws, the
        ''' exception is swallowed, and the panel stays where it was.
        ''' </summary>
        Private Sub PlaceCombo()

            Try
                PlaceCombo(Me.SelectedItems(0))
            Catch
            End Try

        End Sub

        ''' <summary>
        ''' Selects and focuses the row whose vertical span holds the click, which places the combo
        ''' through OnSelectedIndexChanged. The panel's form-relative bounds are then compared in
        ''' screen coordinates, and the drop-down opens only when the click falls inside them.
        ''' </summary>
        Protected Overloads Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            Try
                For Each li As ListViewItem In Items
                    If e.Y >= li.Bounds.Top And _
                       e.Y <= li.Bounds.Bottom Then

                        li.Selected = True
                        li.Focused = True
                        Dim rect As Rectangle = ParentForm.RectangleToScreen(ComboPanel.Bounds)
                        ' Only open the combo when clicked within its bounds.
                        If rect.Contains(PointToScreen(New Point(e.X, e.Y))) Then
                            ProfilesComboBox.Focus()
                            ProfilesComboBox.DroppedDown = True
                        End If
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Right places the combo and moves keyboard focus into it. The other arrow keys only place
        ''' it again.
        ''' </summary>
        Protected Overloads Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

            MyBase.OnKeyDown(e)

            Try
                Select Case e.KeyCode

                    Case Keys.Right
                        PlaceCombo()
                        ProfilesComboBox.Focus()

                    Case Keys.Left, Keys.Up, Keys.Down
                        PlaceCombo()

                End Select
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Places the combo again once the key is released, after the key has moved the selection.
        ''' </summary>
        Protected Overloads Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyUp(e)

            Try
                Select Case e.KeyCode
                    Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                        PlaceCombo()
                End Select
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Placement runs before the base class raises SelectedIndexChanged, so handlers already
        ''' see the combo on the new row.
        ''' </summary>
        Protected Overloads Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
            Try
                PlaceCombo()
            Catch
            End Try
            MyBase.OnSelectedIndexChanged(e)
        End Sub

#Region "Nested type: NotifyHeader"

        ''' <summary>
        ''' Mirrors the Win32 NMHDR layout that GetLParam reads from the message, so the field order
        ''' must stay as it is.
        ''' </summary>
        Private Structure NotifyHeader
            Public hwndFrom As IntPtr
            Public idFrom As Integer
            Public code As Integer
        End Structure

#End Region

    End Class

End Namespace
