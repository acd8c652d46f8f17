Partial Friend Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    '''  Form designer stuff
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart2()
        Dim Office2003NavigationBarRenderer253 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer262 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer256 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer265 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer236 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer241 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer260 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer249 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer251 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer252 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer263 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer257 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer261 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        Dim Office2003NavigationBarRenderer272 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
        '
        'PrefsTree
        '
        ContextHelp.SetShowHelp(Me.PrefsTree, True)
        Me.PrefsTree.Size = New System.Drawing.Size(170, 206)
        Me.PrefsTree.TabIndex = 0
        '
        'Panel_output5
        '
        Me.Panel_output5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_output5.Controls.Add(Me.Label12)
        Me.Panel_output5.Controls.Add(Me.TemplatesFolderBox)
        Me.Panel_output5.Controls.Add(Me.TemplateLangCombo)
        Me.Panel_output5.Controls.Add(Me.Label6)
        Me.Panel_output5.Controls.Add(Me.TemplateDescriptionBox)
        Me.Panel_output5.Controls.Add(Me.Templateslist)
        Me.Panel_output5.Controls.Add(Me.BrowseTemplBtn)
        ContextHelp.SetHelpKeyword(Me.Panel_output5, "outputopt.htm")
        ContextHelp.SetHelpNavigator(Me.Panel_output5, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output5.Location = New System.Drawing.Point(0, 24)
        Me.Panel_output5.Name = "Panel_output5"
        ContextHelp.SetShowHelp(Me.Panel_output5, True)
        Me.Panel_output5.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output5.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label12.Location = New System.Drawing.Point(8, 224)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 20)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "Language:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TemplatesFolderBox
        '
        Me.TemplatesFolderBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TemplatesFolderBox.Location = New System.Drawing.Point(7, 288)
        Me.TemplatesFolderBox.Name = "TemplatesFolderBox"
        Me.TemplatesFolderBox.Size = New System.Drawing.Size(312, 20)
        Me.TemplatesFolderBox.TabIndex = 2
        Me.HoverTips.SetToolTip(Me.TemplatesFolderBox, "Folder with templates")
        '
        'TemplateLangCombo
        '
        Me.TemplateLangCombo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TemplateLangCombo.Location = New System.Drawing.Point(96, 224)
        Me.TemplateLangCombo.Name = "TemplateLangCombo"
        Me.TemplateLangCombo.Size = New System.Drawing.Size(72, 21)
        Me.TemplateLangCombo.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(4, 272)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(224, 20)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Templates Folder:"
        '
        'TemplateDescriptionBox
        '
        Me.TemplateDescriptionBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TemplateDescriptionBox.BackColor = System.Drawing.SystemColors.Control
        Me.TemplateDescriptionBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TemplateDescriptionBox.Location = New System.Drawing.Point(176, 16)
        Me.TemplateDescriptionBox.Multiline = True
        Me.TemplateDescriptionBox.Name = "TemplateDescriptionBox"
        Me.TemplateDescriptionBox.ReadOnly = True
        Me.TemplateDescriptionBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TemplateDescriptionBox.Size = New System.Drawing.Size(220, 232)
        Me.TemplateDescriptionBox.TabIndex = 4
        Me.HoverTips.SetToolTip(Me.TemplateDescriptionBox, "Description of selected template")
        '
        'Templateslist
        '
        Me.Templateslist.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Templateslist.Location = New System.Drawing.Point(8, 16)
        Me.Templateslist.Name = "Templateslist"
        Me.Templateslist.Size = New System.Drawing.Size(160, 199)
        Me.Templateslist.Sorted = True
        Me.Templateslist.TabIndex = 0
        Me.HoverTips.SetToolTip(Me.Templateslist, "List of available templates")
        '
        'BrowseTemplBtn
        '
        Me.BrowseTemplBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BrowseTemplBtn.Location = New System.Drawing.Point(320, 285)
        Me.BrowseTemplBtn.Name = "BrowseTemplBtn"
        Me.BrowseTemplBtn.Size = New System.Drawing.Size(68, 24)
        Me.BrowseTemplBtn.TabIndex = 3
        Me.BrowseTemplBtn.Text = "Browse..."
        Me.HoverTips.SetToolTip(Me.BrowseTemplBtn, "Folder browser")
        '
        'Panel_output6
        '
        Me.Panel_output6.Controls.Add(Me.GroupBox1)
        ContextHelp.SetHelpKeyword(Me.Panel_output6, "outputopt.htm")
        ContextHelp.SetHelpNavigator(Me.Panel_output6, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output6.Location = New System.Drawing.Point(0, 24)
        Me.Panel_output6.Name = "Panel_output6"
        ContextHelp.SetShowHelp(Me.Panel_output6, True)
        Me.Panel_output6.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output6.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioEnumUnsorted)
        Me.GroupBox1.Controls.Add(Me.RadioEnumByValue)
        Me.GroupBox1.Controls.Add(Me.RadioEnumByName)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(264, 104)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enumeration items sort order"
        '
        'RadioEnumUnsorted
        '
        Me.RadioEnumUnsorted.Location = New System.Drawing.Point(16, 72)
        Me.RadioEnumUnsorted.Name = "RadioEnumUnsorted"
        Me.RadioEnumUnsorted.Size = New System.Drawing.Size(128, 24)
        Me.RadioEnumUnsorted.TabIndex = 2
        Me.RadioEnumUnsorted.Text = "Unsorted"
        '
        'RadioEnumByValue
        '
        Me.RadioEnumByValue.Location = New System.Drawing.Point(16, 48)
        Me.RadioEnumByValue.Name = "RadioEnumByValue"
        Me.RadioEnumByValue.Size = New System.Drawing.Size(128, 24)
        Me.RadioEnumByValue.TabIndex = 1
        Me.RadioEnumByValue.Text = "By value"
        '
        'RadioEnumByName
        '
        Me.RadioEnumByName.Location = New System.Drawing.Point(16, 24)
        Me.RadioEnumByName.Name = "RadioEnumByName"
        Me.RadioEnumByName.Size = New System.Drawing.Size(128, 24)
        Me.RadioEnumByName.TabIndex = 0
        Me.RadioEnumByName.Text = "By name"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.CommentSettingsEditorConstructors)
        ContextHelp.SetHelpKeyword(Me.Panel2, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel2.Location = New System.Drawing.Point(0, 24)
        Me.Panel2.Name = "Panel2"
        ContextHelp.SetShowHelp(Me.Panel2, True)
        Me.Panel2.Size = New System.Drawing.Size(396, 336)
        Me.Panel2.TabIndex = 0
        '
        'CommentSettingsEditorConstructors
        '
        Me.CommentSettingsEditorConstructors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorConstructors.Settings = Nothing
        Me.CommentSettingsEditorConstructors.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorConstructors.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorConstructors.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.constructors
        Me.CommentSettingsEditorConstructors.Name = "CommentSettingsEditorConstructors"
        Me.CommentSettingsEditorConstructors.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorConstructors.TabIndex = 0
        '
        'Panel8
        '
        Me.Panel8.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel8.Controls.Add(Me.CommentSettingsEditorProperties)
        ContextHelp.SetHelpKeyword(Me.Panel8, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel8, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel8.Location = New System.Drawing.Point(0, 24)
        Me.Panel8.Name = "Panel8"
        ContextHelp.SetShowHelp(Me.Panel8, True)
        Me.Panel8.Size = New System.Drawing.Size(396, 336)
        Me.Panel8.TabIndex = 0
        '
        'CommentSettingsEditorProperties
        '
        Me.CommentSettingsEditorProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorProperties.Settings = Nothing
        Me.CommentSettingsEditorProperties.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorProperties.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorProperties.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.properties
        Me.CommentSettingsEditorProperties.Name = "CommentSettingsEditorProperties"
        Me.CommentSettingsEditorProperties.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorProperties.TabIndex = 0
        '
        'Panel9
        '
        Me.Panel9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel9.Controls.Add(Me.CommentSettingsEditorEvents)
        ContextHelp.SetHelpKeyword(Me.Panel9, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel9, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel9.Location = New System.Drawing.Point(0, 24)
        Me.Panel9.Name = "Panel9"
        ContextHelp.SetShowHelp(Me.Panel9, True)
        Me.Panel9.Size = New System.Drawing.Size(396, 336)
        Me.Panel9.TabIndex = 0
        '
        'CommentSettingsEditorEvents
        '
        Me.CommentSettingsEditorEvents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorEvents.Settings = Nothing
        Me.CommentSettingsEditorEvents.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorEvents.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorEvents.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.events
        Me.CommentSettingsEditorEvents.Name = "CommentSettingsEditorEvents"
        Me.CommentSettingsEditorEvents.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorEvents.TabIndex = 0
        '
        'Panel10
        '
        Me.Panel10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel10.Controls.Add(Me.CommentSettingsEditorClasses)
        ContextHelp.SetHelpKeyword(Me.Panel10, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel10, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel10.Location = New System.Drawing.Point(0, 24)
        Me.Panel10.Name = "Panel10"
        ContextHelp.SetShowHelp(Me.Panel10, True)
        Me.Panel10.Size = New System.Drawing.Size(396, 336)
        Me.Panel10.TabIndex = 0
        '
        'CommentSettingsEditorClasses
        '
        Me.CommentSettingsEditorClasses.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorClasses.Settings = Nothing
        Me.CommentSettingsEditorClasses.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorClasses.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorClasses.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.classes
        Me.CommentSettingsEditorClasses.Name = "CommentSettingsEditorClasses"
        Me.CommentSettingsEditorClasses.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorClasses.TabIndex = 0
        '
        'Panel11
        '
        Me.Panel11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel11.Controls.Add(Me.CommentSettingsEditorInterfaces)
        ContextHelp.SetHelpKeyword(Me.Panel11, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel11, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel11.Location = New System.Drawing.Point(0, 24)
        Me.Panel11.Name = "Panel11"
        ContextHelp.SetShowHelp(Me.Panel11, True)
        Me.Panel11.Size = New System.Drawing.Size(396, 336)
        Me.Panel11.TabIndex = 0
        '
        'CommentSettingsEditorInterfaces
        '
        Me.CommentSettingsEditorInterfaces.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorInterfaces.Settings = Nothing
        Me.CommentSettingsEditorInterfaces.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorInterfaces.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorInterfaces.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.interfaces
        Me.CommentSettingsEditorInterfaces.Name = "CommentSettingsEditorInterfaces"
        Me.CommentSettingsEditorInterfaces.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorInterfaces.TabIndex = 0
        '
        'Panel12
        '
        Me.Panel12.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel12.Controls.Add(Me.CommentSettingsEditorStructures)
        ContextHelp.SetHelpKeyword(Me.Panel12, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel12, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel12.Location = New System.Drawing.Point(0, 24)
        Me.Panel12.Name = "Panel12"
        ContextHelp.SetShowHelp(Me.Panel12, True)
        Me.Panel12.Size = New System.Drawing.Size(396, 336)
        Me.Panel12.TabIndex = 0
        '
        'CommentSettingsEditorStructures
        '
        Me.CommentSettingsEditorStructures.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorStructures.Settings = Nothing
        Me.CommentSettingsEditorStructures.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorStructures.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorStructures.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.structures
        Me.CommentSettingsEditorStructures.Name = "CommentSettingsEditorStructures"
        Me.CommentSettingsEditorStructures.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorStructures.TabIndex = 0
        '
        'Panel13
        '
        Me.Panel13.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel13.Controls.Add(Me.CommentSettingsEditorFields)
        ContextHelp.SetHelpKeyword(Me.Panel13, "commentopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.Panel13, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel13.Location = New System.Drawing.Point(0, 24)
        Me.Panel13.Name = "Panel13"
        ContextHelp.SetShowHelp(Me.Panel13, True)
        Me.Panel13.Size = New System.Drawing.Size(396, 336)
        Me.Panel13.TabIndex = 0
        '
        'CommentSettingsEditorFields
        '
        Me.CommentSettingsEditorFields.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CommentSettingsEditorFields.Settings = Nothing
        Me.CommentSettingsEditorFields.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorFields.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorFields.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.fields
        Me.CommentSettingsEditorFields.Name = "CommentSettingsEditorFields"
        Me.CommentSettingsEditorFields.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorFields.TabIndex = 0
        '
        'NavigationBarPanel_compile1
        '
        Me.NavigationBarPanel_compile1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_compile1.Controls.Add(Me.Panel_compile1)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_compile1, "compileopt_1.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_compile1, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_compile1.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_compile1.Name = "NavigationBarPanel_compile1"
        Office2003NavigationBarRenderer253.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer253.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer253.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer253.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_compile1.Renderer = Office2003NavigationBarRenderer253
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_compile1, True)
        Me.NavigationBarPanel_compile1.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_compile1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_compile1.TabIndex = 1
        Me.NavigationBarPanel_compile1.Text = "Members to be Included"
        '
        'NavigationBarPanel_misc2
        '
        Me.NavigationBarPanel_misc2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_misc2.Controls.Add(Me.Panel_misc1)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_misc2, "miscellanousopt_1.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_misc2, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_misc2.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_misc2.Name = "NavigationBarPanel_misc2"
        Office2003NavigationBarRenderer262.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer262.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer262.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer262.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_misc2.Renderer = Office2003NavigationBarRenderer262
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_misc2, True)
        Me.NavigationBarPanel_misc2.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_misc2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_misc2.TabIndex = 10
        Me.NavigationBarPanel_misc2.Text = "Page Properties"
        '
        'NavigationBarPanel_output1
        '
        Me.NavigationBarPanel_output1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output1.Controls.Add(Me.Panel_output1)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output1, "outputopt.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output1, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output1.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output1.Name = "NavigationBarPanel_output1"
        Office2003NavigationBarRenderer256.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer256.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer256.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer256.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output1.Renderer = Office2003NavigationBarRenderer256
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output1, True)
        Me.NavigationBarPanel_output1.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output1.TabIndex = 6
        Me.NavigationBarPanel_output1.Text = "Output - General"
        '
        'NavigationBarPanel_output6
        '
        Me.NavigationBarPanel_output6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output6.Controls.Add(Me.Panel_output6)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output6, "enumerations.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output6, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output6.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output6.Name = "NavigationBarPanel_output6"
        Office2003NavigationBarRenderer265.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer265.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer265.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer265.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output6.Renderer = Office2003NavigationBarRenderer265
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output6, True)
        Me.NavigationBarPanel_output6.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output6.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output6.TabIndex = 14
        Me.NavigationBarPanel_output6.Text = "Enumerations"
        '
        'NavigationBarPanel_output5
        '
        Me.NavigationBarPanel_output5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output5.Controls.Add(Me.Panel_output5)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output5, "documentation_format.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output5, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output5.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output5.Name = "NavigationBarPanel_output5"
        Office2003NavigationBarRenderer236.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer236.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer236.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer236.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output5.Renderer = Office2003NavigationBarRenderer236
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output5, True)
        Me.NavigationBarPanel_output5.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output5.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output5.TabIndex = 13
        Me.NavigationBarPanel_output5.Text = "Output - Documentation Format"
        '
        'NavigationBarPanel_compile3
        '
        Me.NavigationBarPanel_compile3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_compile3.Controls.Add(Me.Panel_compile3)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_compile3, "compileopt_3.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_compile3, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_compile3.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_compile3.Name = "NavigationBarPanel_compile3"
        Office2003NavigationBarRenderer241.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer241.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer241.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer241.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_compile3.Renderer = Office2003NavigationBarRenderer241
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_compile3, True)
        Me.NavigationBarPanel_compile3.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_compile3.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_compile3.TabIndex = 4
        Me.NavigationBarPanel_compile3.Text = "Context Help"
        '
        'NavigationBarPanel_output4
        '
        Me.NavigationBarPanel_output4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output4.Controls.Add(Me.Panel_output2)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output4, "outputopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output4, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output4.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output4.Name = "NavigationBarPanel_output4"
        Office2003NavigationBarRenderer260.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer260.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer260.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer260.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output4.Renderer = Office2003NavigationBarRenderer260
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output4, True)
        Me.NavigationBarPanel_output4.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output4.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output4.TabIndex = 7
        Me.NavigationBarPanel_output4.Text = "Name format of generated files"
        '
        'NavigationBarPanel_compile4
        '
        Me.NavigationBarPanel_compile4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_compile4.Controls.Add(Me.Panel_compile4)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_compile4, "compileopt_4.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_compile4, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_compile4.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_compile4.Name = "NavigationBarPanel_compile4"
        Office2003NavigationBarRenderer249.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer249.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer249.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer249.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_compile4.Renderer = Office2003NavigationBarRenderer249
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_compile4, True)
        Me.NavigationBarPanel_compile4.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_compile4.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_compile4.TabIndex = 5
        Me.NavigationBarPanel_compile4.Text = "Conditional Compilation"
        '
        'NavigationBarPanel_compile2
        '
        Me.NavigationBarPanel_compile2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_compile2.Controls.Add(Me.Panel_compile2)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_compile2, "compileopt_2.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_compile2, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_compile2.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_compile2.Name = "NavigationBarPanel_compile2"
        Office2003NavigationBarRenderer251.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer251.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer251.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer251.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_compile2.Renderer = Office2003NavigationBarRenderer251
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_compile2, True)
        Me.NavigationBarPanel_compile2.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_compile2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_compile2.TabIndex = 2
        Me.NavigationBarPanel_compile2.Text = "Select the Files to Document"
        '
        'NavigationBarPanel_misc3
        '
        Me.NavigationBarPanel_misc3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_misc3.Controls.Add(Me.Panel_misc4)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_misc3, "custom_variables.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_misc3, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_misc3.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_misc3.Name = "NavigationBarPanel_misc3"
        Office2003NavigationBarRenderer252.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer252.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer252.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer252.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_misc3.Renderer = Office2003NavigationBarRenderer252
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_misc3, True)
        Me.NavigationBarPanel_misc3.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_misc3.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_misc3.TabIndex = 12
        Me.NavigationBarPanel_misc3.Text = "Custom variables"
        '
        'NavigationBarPanel_misc1
        '
        Me.NavigationBarPanel_misc1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_misc1.Controls.Add(Me.Panel_misc0)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_misc1, "miscellanousopt_0.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_misc1, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_misc1.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_misc1.Name = "NavigationBarPanel_misc1"
        Office2003NavigationBarRenderer263.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer263.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer263.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer263.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_misc1.Renderer = Office2003NavigationBarRenderer263
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_misc1, True)
        Me.NavigationBarPanel_misc1.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_misc1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_misc1.TabIndex = 11
        Me.NavigationBarPanel_misc1.Text = "Root namespace"
        '
        'NavigationBarPanel_output3
        '
        Me.NavigationBarPanel_output3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output3.Controls.Add(Me.Panel_output3)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output3, "outputopt_c.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output3, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output3.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output3.Name = "NavigationBarPanel_output3"
        Office2003NavigationBarRenderer257.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer257.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer257.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer257.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output3.Renderer = Office2003NavigationBarRenderer257
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output3, True)
        Me.NavigationBarPanel_output3.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output3.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output3.TabIndex = 8
        Me.NavigationBarPanel_output3.Text = "Platforms & Frameworks"
        '
        'NavigationBarPanel_output2
        '
        Me.NavigationBarPanel_output2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_output2.Controls.Add(Me.Panel_misc3)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output2, "outputopt_b.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output2, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_output2.Location = New System.Drawing.Point(4, 48)
        Me.NavigationBarPanel_output2.Name = "NavigationBarPanel_output2"
        Office2003NavigationBarRenderer261.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer261.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer261.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer261.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_output2.Renderer = Office2003NavigationBarRenderer261
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_output2, True)
        Me.NavigationBarPanel_output2.Size = New System.Drawing.Size(398, 347)
        Me.NavigationBarPanel_output2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_output2.TabIndex = 9
        Me.NavigationBarPanel_output2.Text = "Syntax & Source Code"
        '
        'NavigationBarPanel_comment10
        '
        Me.NavigationBarPanel_comment10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_comment10.Controls.Add(Me.Panel13)
        ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment10, "editing_comment_template.htm")
        ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment10, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavigationBarPanel_comment10.Location = New System.Drawing.Point(4, 22)
        Me.NavigationBarPanel_comment10.Name = "NavigationBarPanel_comment10"
        Office2003NavigationBarRenderer272.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer272.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.Control, System.Drawing.SystemColors.ControlDark, 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Normal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer272.NavigationBarSubHeaderFont = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Regular Or System.Drawing.FontStyle.Bold), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Office2003NavigationBarRenderer272.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.NavigationBarPanel_comment10.Renderer = Office2003NavigationBarRenderer272
        ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment10, True)
        Me.NavigationBarPanel_comment10.Size = New System.Drawing.Size(398, 366)
        Me.NavigationBarPanel_comment10.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.WinXP
        Me.NavigationBarPanel_comment10.TabIndex = 12
        Me.NavigationBarPanel_comment10.Text = "Comment Template - Fields & Constants"
        '
        'NavigationBarPanel_comment9
        '
        Me.NavigationBarPanel_comment9.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigationBarPanel_comment9.Controls.Add(Me.Panel12)
    End Sub

End Class
