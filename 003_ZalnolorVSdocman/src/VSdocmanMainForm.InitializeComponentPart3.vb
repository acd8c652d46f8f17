Partial Friend Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponentPart3()
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment9, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment9, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment9.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment9.Name = "NavigationBarPanel_comment9"
    Dim Office2003NavigationBarRenderer57 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer57.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer57.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer57.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer57.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment9.Renderer = Office2003NavigationBarRenderer57
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment9, True)
    Me.NavigationBarPanel_comment9.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment9.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment9.TabIndex = 11
    Me.NavigationBarPanel_comment9.Text = "Comment Template - Structures"
    '
    'NavigationBarPanel_comment8
    '
    Me.NavigationBarPanel_comment8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment8.Controls.Add(Me.Panel11)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment8, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment8, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment8.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment8.Name = "NavigationBarPanel_comment8"
    Dim Office2003NavigationBarRenderer58 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer58.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer58.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer58.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer58.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment8.Renderer = Office2003NavigationBarRenderer58
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment8, True)
    Me.NavigationBarPanel_comment8.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment8.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment8.TabIndex = 10
    Me.NavigationBarPanel_comment8.Text = "Comment Template - Interfaces"
    '
    'NavigationBarPanel_comment7
    '
    Me.NavigationBarPanel_comment7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment7.Controls.Add(Me.Panel10)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment7, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment7, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment7.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment7.Name = "NavigationBarPanel_comment7"
    Dim Office2003NavigationBarRenderer59 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer59.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer59.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer59.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer59.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment7.Renderer = Office2003NavigationBarRenderer59
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment7, True)
    Me.NavigationBarPanel_comment7.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment7.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment7.TabIndex = 9
    Me.NavigationBarPanel_comment7.Text = "Comment Template - Classes"
    '
    'NavigationBarPanel_comment6
    '
    Me.NavigationBarPanel_comment6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment6.Controls.Add(Me.Panel9)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment6, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment6, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment6.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment6.Name = "NavigationBarPanel_comment6"
    Dim Office2003NavigationBarRenderer60 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer60.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer60.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer60.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer60.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment6.Renderer = Office2003NavigationBarRenderer60
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment6, True)
    Me.NavigationBarPanel_comment6.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment6.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment6.TabIndex = 8
    Me.NavigationBarPanel_comment6.Text = "Comment Template - Events"
    '
    'NavigationBarPanel_comment5
    '
    Me.NavigationBarPanel_comment5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment5.Controls.Add(Me.Panel8)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment5, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment5, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment5.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment5.Name = "NavigationBarPanel_comment5"
    Dim Office2003NavigationBarRenderer61 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer61.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer61.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer61.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer61.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment5.Renderer = Office2003NavigationBarRenderer61
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment5, True)
    Me.NavigationBarPanel_comment5.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment5.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment5.TabIndex = 7
    Me.NavigationBarPanel_comment5.Text = "Comment Template - Properties"
    '
    'NavigationBarPanel_comment4
    '
    Me.NavigationBarPanel_comment4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment4.Controls.Add(Me.Panel2)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment4, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment4, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment4.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment4.Name = "NavigationBarPanel_comment4"
    Dim Office2003NavigationBarRenderer62 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer62.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer62.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer62.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer62.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment4.Renderer = Office2003NavigationBarRenderer62
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment4, True)
    Me.NavigationBarPanel_comment4.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment4.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment4.TabIndex = 6
    Me.NavigationBarPanel_comment4.Text = "Comment Template - Constructors"
    '
    'NavigationBarPanel_comment2
    '
    Me.NavigationBarPanel_comment2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment2.Controls.Add(Me.Panel_comment2)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment2, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment2, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment2.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment2.Name = "NavigationBarPanel_comment2"
    Dim Office2003NavigationBarRenderer63 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer63.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer63.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer63.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer63.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment2.Renderer = Office2003NavigationBarRenderer63
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment2, True)
    Me.NavigationBarPanel_comment2.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment2.TabIndex = 2
    Me.NavigationBarPanel_comment2.Text = "Comment Template - Methods"
    '
    'NavigationBarPanel_comment3
    '
    Me.NavigationBarPanel_comment3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment3.Controls.Add(Me.Panel_comment3)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment3, "commentopt_3.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment3, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment3.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment3.Name = "NavigationBarPanel_comment3"
    Dim Office2003NavigationBarRenderer64 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer64.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer64.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer64.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer64.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment3.Renderer = Office2003NavigationBarRenderer64
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment3, True)
    Me.NavigationBarPanel_comment3.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment3.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment3.TabIndex = 3
    Me.NavigationBarPanel_comment3.Text = "User Tags"
    '
    'NavigationBarPanel_miscprefs1
    '
    Me.NavigationBarPanel_miscprefs1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.HhcExeBox)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Label21)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.BtnAutoFindHhcExe)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.BtnBrowseHhcExe)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.LinkLabel2)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Label22)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.HxCompBox)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Label51)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Button3)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Button2)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.LinkLabel1)
    Me.NavigationBarPanel_miscprefs1.Controls.Add(Me.Label49)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_miscprefs1, "miscellanousopt_4.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_miscprefs1, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_miscprefs1.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_miscprefs1.Name = "NavigationBarPanel_miscprefs1"
    Dim Office2003NavigationBarRenderer65 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer65.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer65.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer65.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer65.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_miscprefs1.Renderer = Office2003NavigationBarRenderer65
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_miscprefs1, True)
    Me.NavigationBarPanel_miscprefs1.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_miscprefs1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_miscprefs1.TabIndex = 1
    Me.NavigationBarPanel_miscprefs1.Text = "Environment"
    '
    'HhcExeBox
    '
    Me.HhcExeBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HhcExeBox.Location = New System.Drawing.Point(8, 53)
    Me.HhcExeBox.Name = "HhcExeBox"
    Me.HhcExeBox.Size = New System.Drawing.Size(304, 20)
    Me.HhcExeBox.TabIndex = 7
    Me.HoverTips.SetToolTip(Me.HhcExeBox, "The path to hhc.exe compiler which is needed for CHM documentation.")
    '
    'Label21
    '
    Me.Label21.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label21.Location = New System.Drawing.Point(8, 77)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(304, 28)
    Me.Label21.TabIndex = 11
    Me.Label21.Text = "If you cannot find hhc.exe, you need to install free HTML Help Workshop from Micro" & _
        "soft:"
    '
    'BtnAutoFindHhcExe
    '
    Me.BtnAutoFindHhcExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BtnAutoFindHhcExe.Location = New System.Drawing.Point(318, 84)
    Me.BtnAutoFindHhcExe.Name = "BtnAutoFindHhcExe"
    Me.BtnAutoFindHhcExe.Size = New System.Drawing.Size(76, 24)
    Me.BtnAutoFindHhcExe.TabIndex = 10
    Me.BtnAutoFindHhcExe.Text = "Auto-find"
    Me.HoverTips.SetToolTip(Me.BtnAutoFindHhcExe, "Try to find hhc.exe automatically")
    '
    'BtnBrowseHhcExe
    '
    Me.BtnBrowseHhcExe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BtnBrowseHhcExe.Location = New System.Drawing.Point(318, 52)
    Me.BtnBrowseHhcExe.Name = "BtnBrowseHhcExe"
    Me.BtnBrowseHhcExe.Size = New System.Drawing.Size(76, 24)
    Me.BtnBrowseHhcExe.TabIndex = 8
    Me.BtnBrowseHhcExe.Text = "Browse..."
    '
    'LinkLabel2
    '
    Me.LinkLabel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LinkLabel2.Location = New System.Drawing.Point(8, 109)
    Me.LinkLabel2.Name = "LinkLabel2"
    Me.LinkLabel2.Size = New System.Drawing.Size(304, 36)
    Me.LinkLabel2.TabIndex = 9
    Me.LinkLabel2.TabStop = True
    Me.LinkLabel2.Text = "http://www.docs-vendor.example/vsdocman-faqs/where-can-i-download-chm-compiler-hhc-exe.ht" & _
        "ml"
    Me.HoverTips.SetToolTip(Me.LinkLabel2, "Download CHM compiler")
    '
    'Label22
    '
    Me.Label22.Location = New System.Drawing.Point(8, 37)
    Me.Label22.Name = "Label22"
    Me.Label22.Size = New System.Drawing.Size(314, 20)
    Me.Label22.TabIndex = 6
    Me.Label22.Text = "Path to CHM compiler hhc.exe:"
    '
    'HxCompBox
    '
    Me.HxCompBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HxCompBox.Location = New System.Drawing.Point(8, 187)
    Me.HxCompBox.Name = "HxCompBox"
    Me.HxCompBox.Size = New System.Drawing.Size(304, 20)
    Me.HxCompBox.TabIndex = 1
    Me.HoverTips.SetToolTip(Me.HxCompBox, "The path to hxcomp.exe compiler which is needed for Microsoft Help 2 documentatio" & _
            "n.")
    '
    'Label51
    '
    Me.Label51.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Label51.Location = New System.Drawing.Point(8, 211)
    Me.Label51.Name = "Label51"
    Me.Label51.Size = New System.Drawing.Size(304, 28)
    Me.Label51.TabIndex = 5
    Me.Label51.Text = "If you cannot find HxComp.exe, you need to install free Visual Studio SDK from Mic" & _
        "rosoft:"
    '
    'Button3
    '
    Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button3.Location = New System.Drawing.Point(318, 218)
    Me.Button3.Name = "Button3"
    Me.Button3.Size = New System.Drawing.Size(76, 24)
    Me.Button3.TabIndex = 4
    Me.Button3.Text = "Auto-find"
    Me.HoverTips.SetToolTip(Me.Button3, "Try to find hxcomp.exe automatically")
    '
    'Button2
    '
    Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Button2.Location = New System.Drawing.Point(318, 186)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(76, 24)
    Me.Button2.TabIndex = 2
    Me.Button2.Text = "Browse..."
    '
    'LinkLabel1
    '
    Me.LinkLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LinkLabel1.Location = New System.Drawing.Point(8, 243)
    Me.LinkLabel1.Name = "LinkLabel1"
    Me.LinkLabel1.Size = New System.Drawing.Size(304, 36)
    Me.LinkLabel1.TabIndex = 3
    Me.LinkLabel1.TabStop = True
    Me.LinkLabel1.Text = "http://www.docs-vendor.example/vsdocman-faqs/where-can-i-download-hxcomp.exe.html"
    Me.HoverTips.SetToolTip(Me.LinkLabel1, "Download Visual Studio SDK")
    '
    'Label49
    '
    Me.Label49.Location = New System.Drawing.Point(8, 171)
    Me.Label49.Name = "Label49"
    Me.Label49.Size = New System.Drawing.Size(314, 20)
    Me.Label49.TabIndex = 0
    Me.Label49.Text = "Path to HxS compiler HxComp.exe:"
    '
    'NavigationBarPanel_comment1
    '
    Me.NavigationBarPanel_comment1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment1.Controls.Add(Me.Panel_comment1)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment1, "commentopt_1.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment1, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment1.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment1.Name = "NavigationBarPanel_comment1"
    Dim Office2003NavigationBarRenderer66 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer66.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer66.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer66.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer66.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment1.Renderer = Office2003NavigationBarRenderer66
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment1, True)
    Me.NavigationBarPanel_comment1.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment1.TabIndex = 0
    Me.NavigationBarPanel_comment1.Text = "XML Comments Settings"
    '
    'NavigationBarPanel_editor2
    '
    Me.NavigationBarPanel_editor2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_editor2.Controls.Add(Me.Panel_editor2)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_editor2, "comeditor_opt2.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_editor2, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_editor2.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_editor2.Name = "NavigationBarPanel_editor2"
    Dim Office2003NavigationBarRenderer67 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer67.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer67.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer67.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer67.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_editor2.Renderer = Office2003NavigationBarRenderer67
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_editor2, True)
    Me.NavigationBarPanel_editor2.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_editor2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_editor2.TabIndex = 5
    Me.NavigationBarPanel_editor2.Text = "Comment Editor Window"
    '
    'NavigationBarPanel_editor1
    '
    Me.NavigationBarPanel_editor1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_editor1.Controls.Add(Me.Panel_editor1)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_editor1, "comeditoroptions.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_editor1, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_editor1.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_editor1.Name = "NavigationBarPanel_editor1"
    Dim Office2003NavigationBarRenderer68 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer68.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer68.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer68.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer68.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_editor1.Renderer = Office2003NavigationBarRenderer68
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_editor1, True)
    Me.NavigationBarPanel_editor1.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_editor1.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_editor1.TabIndex = 4
    Me.NavigationBarPanel_editor1.Text = "Comment Editor - Others"
    '
    'NavigationBarPanel_compile2b
    '
    Me.NavigationBarPanel_compile2b.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_compile2b.Controls.Add(Me.RegexFilterCollectionEditor1)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_compile2b, "regex_filters.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_compile2b, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_compile2b.Location = New System.Drawing.Point(4, 48)
    Me.NavigationBarPanel_compile2b.Name = "NavigationBarPanel_compile2b"
    Dim Office2003NavigationBarRenderer69 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer69.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer69.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer69.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer69.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_compile2b.Renderer = Office2003NavigationBarRenderer69
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_compile2b, True)
    Me.NavigationBarPanel_compile2b.Size = New System.Drawing.Size(398, 347)
    Me.NavigationBarPanel_compile2b.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_compile2b.TabIndex = 15
    Me.NavigationBarPanel_compile2b.Text = "Filter members with regular expressions"
    '
    'RegexFilterCollectionEditor1
    '
    Me.RegexFilterCollectionEditor1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.RegexFilterCollectionEditor1.Font = New System.Drawing.Font("Tahoma", 8.0!)
    Me.RegexFilterCollectionEditor1.Location = New System.Drawing.Point(0, 24)
    Me.RegexFilterCollectionEditor1.MinimumSize = New System.Drawing.Size(360, 272)
    Me.RegexFilterCollectionEditor1.Name = "RegexFilterCollectionEditor1"
    Me.RegexFilterCollectionEditor1.Size = New System.Drawing.Size(400, 328)
    Me.RegexFilterCollectionEditor1.TabIndex = 0
    '
    'NavigationBarPanel_miscprefs2
    '
    Me.NavigationBarPanel_miscprefs2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.Label9)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.Label18)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.Label17)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.Label14)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.NumericUpDownDays)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.CheckBoxAutoUpdates)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.ButtonCheckUpdates)
    Me.NavigationBarPanel_miscprefs2.Controls.Add(Me.Label10)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_miscprefs2, "miscellanous_prefs_updates.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_miscprefs2, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_miscprefs2.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_miscprefs2.Name = "NavigationBarPanel_miscprefs2"
    Dim Office2003NavigationBarRenderer70 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer70.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer70.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer70.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer70.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_miscprefs2.Renderer = Office2003NavigationBarRenderer70
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_miscprefs2, True)
    Me.NavigationBarPanel_miscprefs2.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_miscprefs2.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_miscprefs2.TabIndex = 13
    Me.NavigationBarPanel_miscprefs2.Text = "VSdocman Updates"
    '
    'Label9
    '
    Me.Label9.Location = New System.Drawing.Point(24, 144)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(360, 48)
    Me.Label9.TabIndex = 5
    Me.Label9.Text = "You will be only notified if the newer version is found. No message will be shown " & _
        "during checking for update or if there is no update available."
    '
    'Label18
    '
    Me.Label18.Location = New System.Drawing.Point(24, 112)
    Me.Label18.Name = "Label18"
    Me.Label18.Size = New System.Drawing.Size(360, 40)
    Me.Label18.TabIndex = 10
    Me.Label18.Text = "The new version will NOT be automatically installed or downloaded."
    '
    'Label17
    '
    Me.Label17.Location = New System.Drawing.Point(24, 192)
    Me.Label17.Name = "Label17"
    Me.Label17.Size = New System.Drawing.Size(360, 56)
    Me.Label17.TabIndex = 9
    Me.Label17.Text = "No personal information will be sent to us. VSdocman will only read update inform" & _
        "ation from our site."
    '
    'Label14
    '
    Me.Label14.Location = New System.Drawing.Point(160, 64)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(64, 16)
    Me.Label14.TabIndex = 8
    Me.Label14.Text = "days"
    '
    'NumericUpDownDays
    '
    Me.NumericUpDownDays.Location = New System.Drawing.Point(112, 62)
    Me.NumericUpDownDays.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.NumericUpDownDays.Name = "NumericUpDownDays"
    Me.NumericUpDownDays.Size = New System.Drawing.Size(48, 20)
    Me.NumericUpDownDays.TabIndex = 7
    Me.NumericUpDownDays.Value = New Decimal(New Integer() {7, 0, 0, 0})
    '
    'CheckBoxAutoUpdates
    '
    Me.CheckBoxAutoUpdates.Location = New System.Drawing.Point(8, 32)
    Me.CheckBoxAutoUpdates.Name = "CheckBoxAutoUpdates"
    Me.CheckBoxAutoUpdates.Size = New System.Drawing.Size(312, 24)
    Me.CheckBoxAutoUpdates.TabIndex = 6
    Me.CheckBoxAutoUpdates.Text = "Automatically check for updates"
    '
    'ButtonCheckUpdates
    '
    Me.ButtonCheckUpdates.Location = New System.Drawing.Point(184, 280)
    Me.ButtonCheckUpdates.Name = "ButtonCheckUpdates"
    Me.ButtonCheckUpdates.Size = New System.Drawing.Size(200, 24)
    Me.ButtonCheckUpdates.TabIndex = 4
    Me.ButtonCheckUpdates.Text = "Check for updates now"
    Me.HoverTips.SetToolTip(Me.ButtonCheckUpdates, "Check for updates")
    '
    'Label10
    '
    Me.Label10.Location = New System.Drawing.Point(56, 64)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(64, 16)
    Me.Label10.TabIndex = 0
    Me.Label10.Text = "Every"
    '
    'NavigationBarPanel_output7
    '
    Me.NavigationBarPanel_output7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_output7.Controls.Add(Me.TopicCollectionEditor1)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_output7, "custom_topics_props.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_output7, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_output7.Location = New System.Drawing.Point(4, 48)
    Me.NavigationBarPanel_output7.Name = "NavigationBarPanel_output7"
    Dim Office2003NavigationBarRenderer71 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer71.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer71.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer71.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer71.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_output7.Renderer = Office2003NavigationBarRenderer71
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_output7, True)
    Me.NavigationBarPanel_output7.Size = New System.Drawing.Size(398, 347)
    Me.NavigationBarPanel_output7.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_output7.TabIndex = 16
    Me.NavigationBarPanel_output7.Text = "Custom Additional Topics"
    '
    'TopicCollectionEditor1
    '
    Me.TopicCollectionEditor1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.TopicCollectionEditor1.Font = New System.Drawing.Font("Tahoma", 8.0!)
    Me.TopicCollectionEditor1.Location = New System.Drawing.Point(0, 24)
    Me.TopicCollectionEditor1.MinimumSize = New System.Drawing.Size(398, 326)
    Me.TopicCollectionEditor1.Name = "TopicCollectionEditor1"
    Me.TopicCollectionEditor1.Size = New System.Drawing.Size(398, 326)
    Me.TopicCollectionEditor1.TabIndex = 0
    '
    'NavigationBarPanel_comment11
    '
    Me.NavigationBarPanel_comment11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.NavigationBarPanel_comment11.Controls.Add(Me.Panel3)
    Me.ContextHelp.SetHelpKeyword(Me.NavigationBarPanel_comment11, "editing_comment_template.htm")
    Me.ContextHelp.SetHelpNavigator(Me.NavigationBarPanel_comment11, System.Windows.Forms.HelpNavigator.Topic)
    Me.NavigationBarPanel_comment11.Location = New System.Drawing.Point(4, 22)
    Me.NavigationBarPanel_comment11.Name = "NavigationBarPanel_comment11"
    Dim Office2003NavigationBarRenderer72 As New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Metallic)
    Office2003NavigationBarRenderer72.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Office2003NavigationBarRenderer72.NavigationBarSubHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(SystemColors.Control, SystemColors.ControlDark, 90.0F, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Horizontal, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
    Office2003NavigationBarRenderer72.NavigationBarSubHeaderFont = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CType(238, Byte))
    Office2003NavigationBarRenderer72.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(SystemColors.Control)
    Me.NavigationBarPanel_comment11.Renderer = Office2003NavigationBarRenderer72
    Me.ContextHelp.SetShowHelp(Me.NavigationBarPanel_comment11, True)
    Me.NavigationBarPanel_comment11.Size = New System.Drawing.Size(398, 366)
    Me.NavigationBarPanel_comment11.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.Page
    Me.NavigationBarPanel_comment11.TabIndex = 14
    Me.NavigationBarPanel_comment11.Text = "Comment Template - Parameters"
    '
    'Panel3
    '
    Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.Panel3.Controls.Add(Me.CommentSettingsEditorParameters)
    Me.ContextHelp.SetHelpKeyword(Me.Panel3, "commentopt_2.htm")
    Me.ContextHelp.SetHelpNavigator(Me.Panel3, System.Windows.Forms.HelpNavigator.Topic)
    Me.Panel3.Location = New System.Drawing.Point(0, 24)
    Me.Panel3.Name = "Panel3"
    Me.ContextHelp.SetShowHelp(Me.Panel3, True)
    Me.Panel3.Size = New System.Drawing.Size(396, 336)
    Me.Panel3.TabIndex = 0
    '
    'CommentSettingsEditorParameters
    '
    Me.CommentSettingsEditorParameters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.CommentSettingsEditorParameters.Settings = Nothing
    Me.CommentSettingsEditorParameters.Font = New System.Drawing.Font("Tahoma", 8.0!)
    Me.CommentSettingsEditorParameters.Location = New System.Drawing.Point(0, 0)
    Me.CommentSettingsEditorParameters.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.parameters
    Me.CommentSettingsEditorParameters.Name = "CommentSettingsEditorParameters"
  End Sub

End Class
