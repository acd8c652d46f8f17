<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopicCollectionEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ButtonAddRoot As System.Windows.Forms.Button
    Friend WithEvents ButtonAddChild As System.Windows.Forms.Button
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonMoveUp As System.Windows.Forms.Button
    Friend WithEvents ButtonMoveDown As System.Windows.Forms.Button
    Friend WithEvents ButtonDelete As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxId As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxDefaultTopic As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonNormal As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonChapterWithoutText As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonPlaceholder As System.Windows.Forms.RadioButton
    Friend WithEvents PanelTopicTypes As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBoxPlaceholder As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonEditSrc As System.Windows.Forms.Button
    Friend WithEvents ButtonEditor As System.Windows.Forms.Button
    Friend WithEvents TextBoxNamespacePattern As System.Windows.Forms.TextBox
    Friend WithEvents ButtonTest As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TopicCollectionEditor))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ButtonAddRoot = New System.Windows.Forms.Button()
        Me.ButtonAddChild = New System.Windows.Forms.Button()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonMoveUp = New System.Windows.Forms.Button()
        Me.ButtonMoveDown = New System.Windows.Forms.Button()
        Me.ButtonDelete = New System.Windows.Forms.Button()
        Me.ButtonEditSrc = New System.Windows.Forms.Button()
        Me.ButtonEditor = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxTitle = New System.Windows.Forms.TextBox()
        Me.TextBoxId = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxDefaultTopic = New System.Windows.Forms.CheckBox()
        Me.RadioButtonNormal = New System.Windows.Forms.RadioButton()
        Me.RadioButtonChapterWithoutText = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPlaceholder = New System.Windows.Forms.RadioButton()
        Me.PanelTopicTypes = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBoxPlaceholder = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonTest = New System.Windows.Forms.Button()
        Me.TextBoxNamespacePattern = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelTopicTypes.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxPlaceholder.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.AllowDrop = True
        Me.TreeView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(8, 8)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(152, 216)
        Me.TreeView1.TabIndex = 0
        '
        'ButtonAddRoot
        '
        Me.ButtonAddRoot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAddRoot.Location = New System.Drawing.Point(8, 232)
        Me.ButtonAddRoot.Name = "ButtonAddRoot"
        Me.ButtonAddRoot.Size = New System.Drawing.Size(152, 24)
        Me.ButtonAddRoot.TabIndex = 1
        Me.ButtonAddRoot.Text = "Add Root"
        Me.ToolTipHelp.SetToolTip(Me.ButtonAddRoot, "Add new top level topic")
        '
        'ButtonAddChild
        '
        Me.ButtonAddChild.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonAddChild.Location = New System.Drawing.Point(8, 264)
        Me.ButtonAddChild.Name = "ButtonAddChild"
        Me.ButtonAddChild.Size = New System.Drawing.Size(152, 24)
        Me.ButtonAddChild.TabIndex = 2
        Me.ButtonAddChild.Text = "Add Child"
        Me.ToolTipHelp.SetToolTip(Me.ButtonAddChild, "Add new child topic of selected topic")
        '
        'ButtonMoveUp
        '
        Me.ButtonMoveUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveUp.Image = CType(resources.GetObject("ButtonMoveUp.Image"), System.Drawing.Image)
        Me.ButtonMoveUp.Location = New System.Drawing.Point(8, 296)
        Me.ButtonMoveUp.Name = "ButtonMoveUp"
        Me.ButtonMoveUp.Size = New System.Drawing.Size(24, 24)
        Me.ButtonMoveUp.TabIndex = 3
        Me.ToolTipHelp.SetToolTip(Me.ButtonMoveUp, "Move topic up")
        '
        'ButtonMoveDown
        '
        Me.ButtonMoveDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonMoveDown.Image = CType(resources.GetObject("ButtonMoveDown.Image"), System.Drawing.Image)
        Me.ButtonMoveDown.Location = New System.Drawing.Point(40, 296)
        Me.ButtonMoveDown.Name = "ButtonMoveDown"
        Me.ButtonMoveDown.Size = New System.Drawing.Size(24, 24)
        Me.ButtonMoveDown.TabIndex = 4
        Me.ToolTipHelp.SetToolTip(Me.ButtonMoveDown, "Move topic down")
        '
        'ButtonDelete
        '
        Me.ButtonDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonDelete.Image = CType(resources.GetObject("ButtonDelete.Image"), System.Drawing.Image)
        Me.ButtonDelete.Location = New System.Drawing.Point(136, 296)
        Me.ButtonDelete.Name = "ButtonDelete"
        Me.ButtonDelete.Size = New System.Drawing.Size(24, 24)
        Me.ButtonDelete.TabIndex = 5
        Me.ToolTipHelp.SetToolTip(Me.ButtonDelete, "Delete selected topic")
        '
        'ButtonEditSrc
        '
        Me.ButtonEditSrc.Location = New System.Drawing.Point(120, 128)
        Me.ButtonEditSrc.Name = "ButtonEditSrc"
        Me.ButtonEditSrc.Size = New System.Drawing.Size(104, 20)
        Me.ButtonEditSrc.TabIndex = 11
        Me.ButtonEditSrc.Text = "Edit source"
        Me.ToolTipHelp.SetToolTip(Me.ButtonEditSrc, "Edit XML source code of the topic")
        '
        'ButtonEditor
        '
        Me.ButtonEditor.Location = New System.Drawing.Point(8, 128)
        Me.ButtonEditor.Name = "ButtonEditor"
        Me.ButtonEditor.Size = New System.Drawing.Size(104, 20)
        Me.ButtonEditor.TabIndex = 12
        Me.ButtonEditor.Text = "Editor"
        Me.ToolTipHelp.SetToolTip(Me.ButtonEditor, "Edit the topic with WYSIWYG editor")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Topic title:"
        '
        'TextBoxTitle
        '
        Me.TextBoxTitle.Location = New System.Drawing.Point(8, 24)
        Me.TextBoxTitle.Name = "TextBoxTitle"
        Me.TextBoxTitle.Size = New System.Drawing.Size(216, 20)
        Me.TextBoxTitle.TabIndex = 7
        '
        'TextBoxId
        '
        Me.TextBoxId.Location = New System.Drawing.Point(8, 72)
        Me.TextBoxId.Name = "TextBoxId"
        Me.TextBoxId.Size = New System.Drawing.Size(216, 20)
        Me.TextBoxId.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Unique ID:"
        '
        'CheckBoxDefaultTopic
        '
        Me.CheckBoxDefaultTopic.Location = New System.Drawing.Point(8, 104)
        Me.CheckBoxDefaultTopic.Name = "CheckBoxDefaultTopic"
        Me.CheckBoxDefaultTopic.Size = New System.Drawing.Size(216, 20)
        Me.CheckBoxDefaultTopic.TabIndex = 10
        Me.CheckBoxDefaultTopic.Text = "Show as default topic"
        '
        'RadioButtonNormal
        '
        Me.RadioButtonNormal.Location = New System.Drawing.Point(8, 0)
        Me.RadioButtonNormal.Name = "RadioButtonNormal"
        Me.RadioButtonNormal.Size = New System.Drawing.Size(200, 18)
        Me.RadioButtonNormal.TabIndex = 11
        Me.RadioButtonNormal.Text = "Topic or chapter with text"
        '
        'RadioButtonChapterWithoutText
        '
        Me.RadioButtonChapterWithoutText.Location = New System.Drawing.Point(8, 16)
        Me.RadioButtonChapterWithoutText.Name = "RadioButtonChapterWithoutText"
        Me.RadioButtonChapterWithoutText.Size = New System.Drawing.Size(200, 18)
        Me.RadioButtonChapterWithoutText.TabIndex = 12
        Me.RadioButtonChapterWithoutText.Text = "Chapter without text"
        '
        'RadioButtonPlaceholder
        '
        Me.RadioButtonPlaceholder.Location = New System.Drawing.Point(8, 32)
        Me.RadioButtonPlaceholder.Name = "RadioButtonPlaceholder"
        Me.RadioButtonPlaceholder.Size = New System.Drawing.Size(200, 18)
        Me.RadioButtonPlaceholder.TabIndex = 13
        Me.RadioButtonPlaceholder.Text = "Placeholder for namespaces"
        '
        'PanelTopicTypes
        '
        Me.PanelTopicTypes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelTopicTypes.Controls.Add(Me.RadioButtonPlaceholder)
        Me.PanelTopicTypes.Controls.Add(Me.RadioButtonChapterWithoutText)
        Me.PanelTopicTypes.Controls.Add(Me.RadioButtonNormal)
        Me.PanelTopicTypes.Location = New System.Drawing.Point(168, 8)
        Me.PanelTopicTypes.Name = "PanelTopicTypes"
        Me.PanelTopicTypes.Size = New System.Drawing.Size(224, 48)
        Me.PanelTopicTypes.TabIndex = 14
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.ButtonEditor)
        Me.Panel1.Controls.Add(Me.ButtonEditSrc)
        Me.Panel1.Controls.Add(Me.CheckBoxDefaultTopic)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.TextBoxId)
        Me.Panel1.Controls.Add(Me.TextBoxTitle)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(168, 56)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(224, 152)
        Me.Panel1.TabIndex = 15
        '
        'GroupBoxPlaceholder
        '
        Me.GroupBoxPlaceholder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxPlaceholder.Controls.Add(Me.Label4)
        Me.GroupBoxPlaceholder.Controls.Add(Me.ButtonTest)
        Me.GroupBoxPlaceholder.Controls.Add(Me.TextBoxNamespacePattern)
        Me.GroupBoxPlaceholder.Controls.Add(Me.Label3)
        Me.GroupBoxPlaceholder.Location = New System.Drawing.Point(176, 216)
        Me.GroupBoxPlaceholder.Name = "GroupBoxPlaceholder"
        Me.GroupBoxPlaceholder.Size = New System.Drawing.Size(216, 104)
        Me.GroupBoxPlaceholder.TabIndex = 16
        Me.GroupBoxPlaceholder.TabStop = False
        Me.GroupBoxPlaceholder.Text = "Placeholder for namespaces"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 32)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Use regular expression. Leave blank for all namespaces."
        '
        'ButtonTest
        '
        Me.ButtonTest.Location = New System.Drawing.Point(152, 64)
        Me.ButtonTest.Name = "ButtonTest"
        Me.ButtonTest.Size = New System.Drawing.Size(56, 24)
        Me.ButtonTest.TabIndex = 10
        Me.ButtonTest.Text = "Test"
        '
        'TextBoxNamespacePattern
        '
        Me.TextBoxNamespacePattern.Location = New System.Drawing.Point(8, 40)
        Me.TextBoxNamespacePattern.Name = "TextBoxNamespacePattern"
        Me.TextBoxNamespacePattern.Size = New System.Drawing.Size(200, 20)
        Me.TextBoxNamespacePattern.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Namespace full name(s):"
        '
        'TopicCollectionEditor
        '
        Me.Controls.Add(Me.GroupBoxPlaceholder)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelTopicTypes)
        Me.Controls.Add(Me.ButtonDelete)
        Me.Controls.Add(Me.ButtonMoveDown)
        Me.Controls.Add(Me.ButtonMoveUp)
        Me.Controls.Add(Me.ButtonAddChild)
        Me.Controls.Add(Me.ButtonAddRoot)
        Me.Controls.Add(Me.TreeView1)
        Me.MinimumSize = New System.Drawing.Size(398, 326)
        Me.Name = "TopicCollectionEditor"
        Me.Size = New System.Drawing.Size(398, 326)
        Me.PanelTopicTypes.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBoxPlaceholder.ResumeLayout(False)
        Me.GroupBoxPlaceholder.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
