' A user control that offers comment macros in a popup menu and reports the chosen one, wrapped in
' dollar signs, through the MacroSelected event. The menu is built from macroList when the control
' loads. Clicking the button shows the menu beside the control. Choosing the environment variable
' entry first prompts for a variable name.
Partial Friend Class CommentMacroSelector
    Inherits System.Windows.Forms.UserControl

    Public Event MacroSelected(ByVal macro As String)

    ''' <summary>
    ''' The menu is filled in this order, and MenuItem_Click maps a clicked item back to its text by
    ''' index. Each "-" entry becomes a menu separator.
    ''' </summary>
    Private macroList() As String = New String() { _
        "MEMBER-NAME", _
        "MEMBER-FULLNAME", _
        "MEMBER-CREF", _
        "-", _
        "TYPE-NAME", _
        "TYPE-FULLNAME", _
        "TYPE-CREF", _
        "-", _
        "PARAMETERS", _
        "TYPE-PARAMETERS", _
        "-", _
        "DECLARING-TYPE-NAME", _
        "DECLARING-TYPE-FULLNAME", _
        "DECLARING-TYPE-CREF", _
        "DECLARING-TYPE-KIND", _
        "-", _
        "INHERITED-COMMENT-MEMBER-CREF", _
        "-", _
        "DESCRIPTION-ATTRIBUTE", _
        "PROPERTY-GET-OR-SET", _
        "-", _
        "DATE", _
        "TIME", _
        "COMPUTER-NAME", _
        "USER-NAME", _
        "%ENVIRONMENT-VARIABLE%", _
        "-", _
        "IFNOTEMPTY", _
        "ELSEIF", _
        "END-IFNOTEMPTY", _
        "-", _
        "CURSOR" _
    }

    Public Sub New()
        InitializeComponent()
        FormFontAndScaleFixer.FixFont(Me)
        FormFontAndScaleFixer.FixDpiScale(Me)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Separators count as full items in this height estimate. For example, 32 entries at a
        ' menu height of 19 give 608, so the menu opens at the control's right edge, 304 pixels
        ' above its top.
        Dim hgt As Integer = MacroMenu.MenuItems.Count * System.Windows.Forms.SystemInformation.MenuHeight
        MacroMenu.Show(Me, New Point(Me.Width, -CInt(hgt / 2)))
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            MyBase.OnLoad(e)
            FillContextMenu()
        Catch
        End Try
    End Sub

    Private Sub FillContextMenu()
        ' Clearing first stops a repeated load from adding a second set of items.
        MacroMenu.MenuItems.Clear()
        Dim evHandler As New EventHandler(AddressOf MenuItem_Click)
        For Each macro As String In macroList
            MacroMenu.MenuItems.Add(macro, evHandler)
        Next
    End Sub

    Private Sub MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TypeOf sender Is MenuItem Then
                Dim item As MenuItem = CType(sender, MenuItem)
                Dim itemText As String
                ' The typed name is trimmed and upper-cased, so entering " path " yields %PATH%.
                If item.Text.IndexOf("%ENVIRONMENT-VARIABLE%") > -1 Then
                    itemText = InputBox("Environment variable name (e.g. PATH):", "Enter environment variable name")
                    itemText = itemText.Trim.ToUpper
                    itemText = "%" & itemText & "%"
                Else
                    ' This lookup relies on the menu items having been added in macroList order.
                    itemText = macroList(item.Index)
                End If
                ' Every selection is wrapped in dollar signs; for example, CURSOR is raised as
                ' $CURSOR$.
                itemText = "$" & itemText & "$"
                RaiseEvent MacroSelected(itemText)
            End If
        Catch
        End Try
    End Sub

End Class
