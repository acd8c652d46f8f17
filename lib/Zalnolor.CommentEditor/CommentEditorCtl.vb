''' <summary>
''' Edits one member's XML documentation comment, a tab for each section. Init hands it the
''' host's dialogs, the reader that fills a MemberInfo and the writer that stores it;
''' UpdateEditor reads the member and shows it; Apply copies the edits into the MemberInfo and
''' has the writer write the comment. The sections show the comment's XML text as it is, in
''' WYSIWYG mode too.
''' </summary>
Public Class CommentEditorCtl
    Inherits UserControl

    ''' <summary>Tells the host, around an update, which mode the editor is in.</summary>
    Public Class UpdateNotifyEventArgs
        Inherits EventArgs

        Private ReadOnly _isWysiwygMode As Boolean

        Public Sub New(ByVal isWysiwygMode As Boolean)
            _isWysiwygMode = isWysiwygMode
        End Sub

        Public ReadOnly Property IsWysiwygMode() As Boolean
            Get
                Return _isWysiwygMode
            End Get
        End Property
    End Class

    ''' <summary>Raised before UpdateEditor reads the member.</summary>
    Public Event UpdateStarted(ByVal sender As Object, ByVal e As UpdateNotifyEventArgs)
    ''' <summary>Raised when UpdateEditor is done, also after a failure.</summary>
    Public Event UpdateCompleted(ByVal sender As Object, ByVal e As UpdateNotifyEventArgs)

#Region " Fields "

    Private linksDialog As IInterestingLinksDialog
    Private referenceDialog As IReferenceSelectDialog
    Private reader As MemberInfoReader
    Private writer As MemberInfoWriter
    Private settings As SettingsInfo
    ''' <summary>The member shown; Nothing until a member is read.</summary>
    Private info As MemberInfo
    ''' <summary>True while the fields are filled, so filling does not count as an edit.</summary>
    Private filling As Boolean
    ''' <summary>True once the user has changed something since the last read or apply.</summary>
    Private modified As Boolean
    Private _editorTitle As String = String.Empty
    Private _useWysiwygMode As Boolean
    Private _highlightEditableRegions As Boolean

    Private TitleLabel As Label
    Private DeclarationBox As TextBox
    Private WithEvents ApplyButton As ToolStripButton
    Private WithEvents ReloadButton As ToolStripButton
    Private WithEvents ReferenceButton As ToolStripButton
    Private WithEvents LinksButton As ToolStripButton
    Private Tabs As TabControl
    Private SummaryBox As TextBox
    Private RemarksBox As TextBox
    Private ReturnsBox As TextBox
    Private ExampleBox As TextBox
    Private ParamsGrid As DataGridView
    Private TypeParamsGrid As DataGridView
    Private ExceptionsGrid As DataGridView
    Private SeeAlsoGrid As DataGridView
    Private UserTagsGrid As DataGridView

#End Region

#Region " Construction "

    Public Sub New()
        TitleLabel = New Label With {.Dock = DockStyle.Top, .Height = 20, .TextAlign = ContentAlignment.MiddleLeft}
        DeclarationBox = New TextBox With {.Dock = DockStyle.Top, .ReadOnly = True, .Name = "DeclarationBox"}
        Dim tools As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        ApplyButton = New ToolStripButton("Apply")
        ReloadButton = New ToolStripButton("Reload")
        ReferenceButton = New ToolStripButton("Insert reference...")
        LinksButton = New ToolStripButton("Add links...")
        tools.Items.AddRange(New ToolStripItem() {ApplyButton, ReloadButton, ReferenceButton, LinksButton})

        Tabs = New TabControl With {.Dock = DockStyle.Fill}
        SummaryBox = AddTextPage("Summary")
        ParamsGrid = AddGridPage("Parameters", False, "Name", "Type", "Description")
        TypeParamsGrid = AddGridPage("Type parameters", False, "Name", "Description")
        ReturnsBox = AddTextPage("Returns")
        RemarksBox = AddTextPage("Remarks")
        ExampleBox = AddTextPage("Example")
        ExceptionsGrid = AddGridPage("Exceptions", True, "Exception", "Description")
        SeeAlsoGrid = AddGridPage("See also", True, "Link", "Label")
        UserTagsGrid = AddGridPage("User tags", False, "Tag", "Value")

        ' Docking goes from the last control added to the first, so the title ends up on top.
        Me.Controls.AddRange(New Control() {Tabs, tools, DeclarationBox, TitleLabel})
        Me.Size = New Size(480, 320)
        FillEditor()
    End Sub

    Private Function AddTextPage(ByVal title As String) As TextBox
        Dim box As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .AcceptsReturn = True, _
                                     .AcceptsTab = True, .ScrollBars = ScrollBars.Vertical, .Name = title & "Box"}
        AddHandler box.TextChanged, AddressOf SectionChanged
        AddPage(title, box)
        Return box
    End Function

    ''' <summary>Adds a grid whose last column is the entry's text; with canAdd the user adds and deletes rows.</summary>
    Private Function AddGridPage(ByVal title As String, ByVal canAdd As Boolean, ByVal ParamArray headers As String()) As DataGridView
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = canAdd, .AllowUserToDeleteRows = canAdd, _
                                           .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .RowHeadersVisible = canAdd, _
                                           .Name = title.Replace(" ", "") & "Grid"}
        For i As Integer = 0 To headers.Length - 1
            Dim column As Integer = grid.Columns.Add(headers(i), headers(i))
            grid.Columns(column).ReadOnly = Not canAdd AndAlso i < headers.Length - 1
        Next
        AddHandler grid.CellValueChanged, AddressOf SectionChanged
        AddHandler grid.RowsRemoved, AddressOf SectionChanged
        AddPage(title, grid)
        Return grid
    End Function

    Private Sub AddPage(ByVal title As String, ByVal content As Control)
        ' The padding shows the page's colour around the section as a frame when highlighting.
        Dim page As New TabPage(title) With {.Padding = New Padding(2), .UseVisualStyleBackColor = False}
        page.Controls.Add(content)
        Tabs.TabPages.Add(page)
    End Sub

#End Region

#Region " Properties "

    Public Property EditorTitle() As String
        Get
            Return _editorTitle
        End Get
        Set(ByVal value As String)
            _editorTitle = value
            UpdateTitle()
        End Set
    End Property

    ''' <summary>The tool window or main window the editor lives in; SetFocus activates it.</summary>
    Public Property DteParentWindow() As EnvDTE.Window

    ''' <summary>The host keeps this mode between sessions and learns it from the update events.</summary>
    Public Property UseWysiwygMode() As Boolean
        Get
            Return _useWysiwygMode
        End Get
        Set(ByVal value As Boolean)
            _useWysiwygMode = value
        End Set
    End Property

    ''' <summary>Frames the editable sections and shades the read-only fields in the settings' colours.</summary>
    Public Property HighlightEditableRegions() As Boolean
        Get
            Return _highlightEditableRegions
        End Get
        Set(ByVal value As Boolean)
            _highlightEditableRegions = value
            ApplyHighlight()
        End Set
    End Property

    ''' <summary>The editor's font size in points.</summary>
    Public Property FontSize() As Integer
        Get
            Return CInt(Math.Round(Me.Font.SizeInPoints))
        End Get
        Set(ByVal value As Integer)
            Me.Font = New Font(Me.Font.FontFamily, value)
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>Sets the dialogs, the reader and writer of the member, and the settings.</summary>
    Public Sub Init(ByVal linksDialog As IInterestingLinksDialog, ByVal referenceDialog As IReferenceSelectDialog, _
                    ByVal reader As MemberInfoReader, ByVal writer As MemberInfoWriter, ByVal settings As SettingsInfo)
        Me.linksDialog = linksDialog
        Me.referenceDialog = referenceDialog
        Me.reader = reader
        Me.writer = writer
        Me.settings = settings
        If writer IsNot Nothing AndAlso settings IsNot Nothing Then writer.UserTagNames = settings.UserTagNames
        ApplyHighlight()
    End Sub

    ''' <summary>Reads the member through the reader and shows it; unsaved edits are dropped.</summary>
    Public Sub UpdateEditor()
        Dim e As New UpdateNotifyEventArgs(UseWysiwygMode)
        RaiseEvent UpdateStarted(Me, e)
        Try
            If reader IsNot Nothing Then
                reader.ReadInfo()
                info = reader.MemberInfo
            End If
            FillEditor()
        Finally
            RaiseEvent UpdateCompleted(Me, e)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the edits into the MemberInfo and has the writer write the comment. Without edits
    ''' since the last read or apply nothing is written.
    ''' </summary>
    ''' <param name="moveCursor">Passed to the writer: place the caret in the written comment.</param>
    Public Sub Apply(ByVal moveCursor As Boolean)
        If info Is Nothing OrElse writer Is Nothing OrElse Not modified Then Return
        CollectEdits()
        writer.MemberInfo = info
        writer.WriteInfo(moveCursor)
        modified = False
        UpdateTitle()
    End Sub

    ''' <summary>Activates the editor's window and puts the caret in the summary.</summary>
    Public Sub SetFocus()
        If DteParentWindow IsNot Nothing Then DteParentWindow.Activate()
        Tabs.SelectedIndex = 0
        SummaryBox.Focus()
    End Sub

#End Region

#Region " Filling and collecting "

    Private Sub FillEditor()
        filling = True
        Try
            Dim shown As MemberInfo = info
            If shown Is Nothing Then shown = New MemberInfo()
            DeclarationBox.Text = shown.Declaration
            DeclarationBox.Visible = writer IsNot Nothing AndAlso writer.SupportsSourceCode
            SummaryBox.Text = shown.Summary
            RemarksBox.Text = shown.Remarks
            ExampleBox.Text = shown.Example
            ReturnsBox.Text = shown.Returns
            ReturnsBox.Parent.Text = If(shown.MemberType = MemberInfo.MemTypes.mtProperty, "Value", "Returns")
            ReturnsBox.Enabled = shown.IsFunctionWithReturnValue OrElse shown.MemberType = MemberInfo.MemTypes.mtProperty _
                                 OrElse shown.Returns.Length > 0
            FillGrid(ParamsGrid, shown.Params, True)
            FillGrid(TypeParamsGrid, shown.TypeParams, False)
            FillGrid(ExceptionsGrid, shown.Exceptions, False)
            FillGrid(SeeAlsoGrid, shown.See, False)
            UserTagsGrid.Rows.Clear()
            Dim names As String() = If(settings IsNot Nothing, settings.UserTagNames, New String() {})
            For i As Integer = 0 To names.Length - 1
                UserTagsGrid.Rows.Add(names(i), If(i < shown.UserTagValues.Length, shown.UserTagValues(i), String.Empty))
            Next
            Tabs.Enabled = info IsNot Nothing
            ApplyButton.Enabled = info IsNot Nothing
            ReferenceButton.Enabled = info IsNot Nothing AndAlso referenceDialog IsNot Nothing
            LinksButton.Enabled = info IsNot Nothing AndAlso linksDialog IsNot Nothing
        Finally
            filling = False
        End Try
        modified = False
        UpdateTitle()
    End Sub

    ''' <summary>One row an item, the item in the row's Tag: name (and type), then the text.</summary>
    Private Shared Sub FillGrid(ByVal grid As DataGridView, ByVal items As ListMemberItemCollection, ByVal withType As Boolean)
        grid.Rows.Clear()
        For Each item As ListMemberItem In items
            Dim name As String = If(grid.AllowUserToAddRows OrElse item.Parameter.Length = 0, item.Name, item.Parameter)
            Dim row As Integer
            If withType Then
                row = grid.Rows.Add(name, item.Comment, item.Label)
            Else
                row = grid.Rows.Add(name, item.Label)
            End If
            grid.Rows(row).Tag = item
        Next
    End Sub

    Private Sub CollectEdits()
        info.Summary = SummaryBox.Text
        info.Remarks = RemarksBox.Text
        info.Example = ExampleBox.Text
        info.Returns = ReturnsBox.Text
        CollectTexts(ParamsGrid)
        CollectTexts(TypeParamsGrid)
        info.Exceptions = CollectLinks(ExceptionsGrid)
        info.See = CollectLinks(SeeAlsoGrid)
        Dim values(UserTagsGrid.Rows.Count - 1) As String
        For i As Integer = 0 To values.Length - 1
            values(i) = Convert.ToString(UserTagsGrid.Rows(i).Cells(1).Value)
        Next
        info.UserTagValues = values
    End Sub

    ''' <summary>Stores the text column of a fixed grid back into the rows' items.</summary>
    Private Shared Sub CollectTexts(ByVal grid As DataGridView)
        For Each row As DataGridViewRow In grid.Rows
            CType(row.Tag, ListMemberItem).Label = Convert.ToString(row.Cells(grid.ColumnCount - 1).Value)
        Next
    End Sub

    ''' <summary>Builds the list of a grid the user adds to; rows without a name are left out.</summary>
    Private Shared Function CollectLinks(ByVal grid As DataGridView) As ListMemberItemCollection
        Dim result As New ListMemberItemCollection()
        For Each row As DataGridViewRow In grid.Rows
            Dim name As String = Convert.ToString(row.Cells(0).Value).Trim()
            If row.IsNewRow OrElse name.Length = 0 Then Continue For
            Dim item As ListMemberItem = TryCast(row.Tag, ListMemberItem)
            If item Is Nothing Then item = New ListMemberItem With {.Fullname = name}
            item.Name = name
            item.Label = Convert.ToString(row.Cells(1).Value)
            result.Add(item)
        Next
        Return result
    End Function

    ''' <summary>A picked link shows, and is written, by its full id (the links dialog's has its "T:").</summary>
    Private Sub AddLinkRow(ByVal item As ListMemberItem)
        Dim row As Integer = SeeAlsoGrid.Rows.Add(item.Fullname, item.Label)
        SeeAlsoGrid.Rows(row).Tag = item
        modified = True
    End Sub

#End Region

#Region " Display "

    Private Sub UpdateTitle()
        Dim text As String = _editorTitle
        If info IsNot Nothing Then
            text &= " - " & info.Name
            If Not info.HadComment Then text &= " (new comment)"
        End If
        TitleLabel.Text = text
    End Sub

    Private Sub ApplyHighlight()
        Dim frame As Color = SystemColors.Control
        Dim readOnlyBack As Color = SystemColors.Control
        If _highlightEditableRegions AndAlso settings IsNot Nothing Then
            frame = settings.HighlightBorderColor
            readOnlyBack = settings.HighlightNoneditableBgColor
        End If
        For Each page As TabPage In Tabs.TabPages
            page.BackColor = frame
        Next
        DeclarationBox.BackColor = readOnlyBack
        For Each grid As DataGridView In New DataGridView() {ParamsGrid, TypeParamsGrid, UserTagsGrid}
            For Each column As DataGridViewColumn In grid.Columns
                If column.ReadOnly Then column.DefaultCellStyle.BackColor = readOnlyBack
            Next
        Next
    End Sub

#End Region

#Region " Event handlers "

    Private Sub SectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Not filling Then modified = True
    End Sub

    Private Sub ApplyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyButton.Click
        Apply(False)
    End Sub

    Private Sub ReloadButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReloadButton.Click
        UpdateEditor()
    End Sub

    ''' <summary>
    ''' On the see-also page the pick becomes a link; on a text page a &lt;see&gt; element goes in
    ''' at the caret.
    ''' </summary>
    Private Sub ReferenceButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ReferenceButton.Click
        referenceDialog.AllowedReferenceType = AllowedReferenceTypes.All
        referenceDialog.ShowDialog()
        Dim target As String = referenceDialog.Selected
        If String.IsNullOrEmpty(target) Then Return
        Dim box As TextBox = TryCast(Tabs.SelectedTab.Controls(0), TextBox)
        If Tabs.SelectedTab Is SeeAlsoGrid.Parent Then
            AddLinkRow(New ListMemberItem With {.Name = target, .Fullname = target})
        ElseIf box IsNot Nothing Then
            If target.StartsWith("^") Then
                box.SelectedText = "<see href=""" & target.Substring(1) & """/>"
            Else
                box.SelectedText = "<see cref=""" & target & """/>"
            End If
        End If
    End Sub

    Private Sub LinksButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LinksButton.Click
        linksDialog.ShowDialog()
        If linksDialog.Result Is Nothing Then Return
        For Each item As ListMemberItem In linksDialog.Result
            AddLinkRow(item)
        Next
        Tabs.SelectedTab = CType(SeeAlsoGrid.Parent, TabPage)
    End Sub

#End Region

End Class
