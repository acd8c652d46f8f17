Imports Zalnolor.Controls

Partial Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VSdocmanMainForm))
        Dim Office2003NavigationBarRenderer1 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Blue)
        Dim Office2003NavigationBarRenderer2 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Blue)
        Dim Office2003NavigationBarRenderer3 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Blue)
        Dim Office2003NavigationBarRenderer4 As ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer = New ActiproSoftware.UIStudio.NavigationBar.Office2003NavigationBarRenderer(ActiproSoftware.Drawing.WindowsColorSchemeType.Blue)
        '
        'CommentSettingsEditorParameters
        '
        Me.CommentSettingsEditorParameters.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorParameters.TabIndex = 0
        '
        'RegisterBtn
        '
        Me.RegisterBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RegisterBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegisterBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RegisterBtn.Location = New System.Drawing.Point(352, 432)
        Me.RegisterBtn.Name = "RegisterBtn"
        Me.RegisterBtn.Size = New System.Drawing.Size(152, 24)
        Me.RegisterBtn.TabIndex = 8
        Me.RegisterBtn.Text = "   REGISTRATION..."
        Me.HoverTips.SetToolTip(Me.RegisterBtn, "Enter registration code. You can buy VSdocman and obtain registration code here " & _
                "as well.")
        Me.RegisterBtn.Visible = False
        '
        'Label76
        '
        Me.Label76.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label76.Location = New System.Drawing.Point(8, 416)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(128, 16)
        Me.Label76.TabIndex = 10
        Me.Label76.Text = "Active solution profile:"
        Me.Label76.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HoverTips.SetToolTip(Me.Label76, "Currently active settings profile.")
        '
        'Label78
        '
        Me.Label78.Location = New System.Drawing.Point(8, 26)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(108, 16)
        Me.Label78.TabIndex = 3
        Me.Label78.Text = "Project profile:"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HoverTips.SetToolTip(Me.Label78, "Project settings are shown for this project profile.")
        '
        'CompileButton
        '
        Me.CompileButton.BackColor = System.Drawing.SystemColors.Window
        Me.CompileButton.BorderColor = System.Drawing.SystemColors.Control
        Me.CompileButton.Image = CType(resources.GetObject("CompileButton.Image"), System.Drawing.Image)
        Me.CompileButton.Location = New System.Drawing.Point(19, 16)
        Me.CompileButton.Name = "CompileButton"
        Me.CompileButton.Size = New System.Drawing.Size(136, 48)
        Me.CompileButton.TabIndex = 0
        Me.CompileButton.Text = "Compile Project"
        Me.CompileButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HoverTips.SetToolTip(Me.CompileButton, "Compile current project")
        Me.CompileButton.UseVisualStyleBackColor = False
        '
        'CompileSoluToOneButton
        '
        Me.CompileSoluToOneButton.BackColor = System.Drawing.SystemColors.Window
        Me.CompileSoluToOneButton.BorderColor = System.Drawing.SystemColors.Control
        Me.CompileSoluToOneButton.Image = CType(resources.GetObject("CompileSoluToOneButton.Image"), System.Drawing.Image)
        Me.CompileSoluToOneButton.Location = New System.Drawing.Point(19, 88)
        Me.CompileSoluToOneButton.Name = "CompileSoluToOneButton"
        Me.CompileSoluToOneButton.Size = New System.Drawing.Size(136, 48)
        Me.CompileSoluToOneButton.TabIndex = 1
        Me.CompileSoluToOneButton.Text = "Compile Solution to Single Documentation"
        Me.CompileSoluToOneButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HoverTips.SetToolTip(Me.CompileSoluToOneButton, "Compile all projects in the current solution into single documentation")
        Me.CompileSoluToOneButton.UseVisualStyleBackColor = False
        '
        'CompileSoluButton
        '
        Me.CompileSoluButton.BackColor = System.Drawing.SystemColors.Window
        Me.CompileSoluButton.BorderColor = System.Drawing.SystemColors.Control
        Me.CompileSoluButton.Image = CType(resources.GetObject("CompileSoluButton.Image"), System.Drawing.Image)
        Me.CompileSoluButton.Location = New System.Drawing.Point(19, 160)
        Me.CompileSoluButton.Name = "CompileSoluButton"
        Me.CompileSoluButton.Size = New System.Drawing.Size(136, 48)
        Me.CompileSoluButton.TabIndex = 2
        Me.CompileSoluButton.Text = "Compile Projects in Solution Separately"
        Me.CompileSoluButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.HoverTips.SetToolTip(Me.CompileSoluButton, "Compile each projects in the current solution to its own separate documentation")
        Me.CompileSoluButton.UseVisualStyleBackColor = False
        '
        'DropDownButtonProjects
        '
        Me.DropDownButtonProjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DropDownButtonProjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DropDownButtonProjects.Location = New System.Drawing.Point(359, 2)
        Me.DropDownButtonProjects.Name = "DropDownButtonProjects"
        Me.DropDownButtonProjects.Size = New System.Drawing.Size(17, 17)
        Me.DropDownButtonProjects.TabIndex = 17
        Me.DropDownButtonProjects.Text = "Select a project"
        Me.HoverTips.SetToolTip(Me.DropDownButtonProjects, "Select a project")
        Me.DropDownButtonProjects.UseVisualStyleBackColor = True
        '
        'DropDownButtonProjects2
        '
        Me.DropDownButtonProjects2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DropDownButtonProjects2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DropDownButtonProjects2.Location = New System.Drawing.Point(359, 2)
        Me.DropDownButtonProjects2.Name = "DropDownButtonProjects2"
        Me.DropDownButtonProjects2.Size = New System.Drawing.Size(17, 17)
        Me.DropDownButtonProjects2.TabIndex = 18
        Me.DropDownButtonProjects2.Text = "Select a project"
        Me.HoverTips.SetToolTip(Me.DropDownButtonProjects2, "Select a project")
        Me.DropDownButtonProjects2.UseVisualStyleBackColor = True
        '
        'ButtonExportPrefs
        '
        Me.ButtonExportPrefs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonExportPrefs.BackColor = System.Drawing.SystemColors.Window
        Me.ButtonExportPrefs.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonExportPrefs.Location = New System.Drawing.Point(120, 212)
        Me.ButtonExportPrefs.Name = "ButtonExportPrefs"
        Me.ButtonExportPrefs.Size = New System.Drawing.Size(45, 19)
        Me.ButtonExportPrefs.TabIndex = 1
        Me.ButtonExportPrefs.Text = "Export"
        Me.ButtonExportPrefs.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(512, 432)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "   About..."
        '
        'ProfilesComboBox
        '
        Me.ProfilesComboBox.Location = New System.Drawing.Point(88, 24)
        Me.ProfilesComboBox.Name = "ProfilesComboBox"
        Me.ProfilesComboBox.Size = New System.Drawing.Size(212, 21)
        Me.ProfilesComboBox.TabIndex = 0
        '
        'SolutionProfilesComboBox
        '
        Me.SolutionProfilesComboBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SolutionProfilesComboBox.Location = New System.Drawing.Point(8, 432)
        Me.SolutionProfilesComboBox.Name = "SolutionProfilesComboBox"
        Me.SolutionProfilesComboBox.Size = New System.Drawing.Size(216, 21)
        Me.SolutionProfilesComboBox.TabIndex = 7
        '
        'NavigationBar1
        '
        Me.NavigationBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NavigationBar1.Controls.Add(Me.CompileNavigationPane)
        Me.NavigationBar1.Controls.Add(Me.ProjOptionsNavigationPane)
        Me.NavigationBar1.Controls.Add(Me.PreferencesNavigationPane)
        Me.NavigationBar1.Location = New System.Drawing.Point(8, 8)
        Me.NavigationBar1.MaximumBarButtonCount = 3
        Me.NavigationBar1.Name = "NavigationBar1"
        Office2003NavigationBarRenderer1.NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlDark, -90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer1.NavigationPaneDefaultButtonHotBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.Color.FromArgb(CType(CType(193, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(237, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(246, Byte), Integer)), -90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer1.NavigationPaneDefaultButtonHotPressedBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(228, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(246, Byte), Integer)), 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer1.NavigationPaneDefaultButtonPressedBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(246, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(228, Byte), Integer)), 90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Me.NavigationBar1.Renderer = Office2003NavigationBarRenderer1
        Me.NavigationBar1.Size = New System.Drawing.Size(176, 396)
        Me.NavigationBar1.TabIndex = 3
        Me.NavigationBar1.Text = "NavigationBar1"
        '
        'CompileNavigationPane
        '
        Me.CompileNavigationPane.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CompileNavigationPane.Controls.Add(Me.CompileSoluButton)
        Me.CompileNavigationPane.Controls.Add(Me.CompileSoluToOneButton)
        Me.CompileNavigationPane.Controls.Add(Me.CompileButton)
        Me.CompileNavigationPane.Key = "NavigationPane"
        Me.CompileNavigationPane.LargeImage = CType(resources.GetObject("CompileNavigationPane.LargeImage"), System.Drawing.Image)
        Me.CompileNavigationPane.Location = New System.Drawing.Point(1, 26)
        Me.CompileNavigationPane.Name = "CompileNavigationPane"
        Me.CompileNavigationPane.Size = New System.Drawing.Size(174, 235)
        Me.CompileNavigationPane.SmallImage = CType(resources.GetObject("CompileNavigationPane.SmallImage"), System.Drawing.Image)
        Me.CompileNavigationPane.TabIndex = 0
        Me.CompileNavigationPane.Text = "Compile"
        '
        'ProjOptionsNavigationPane
        '
        Me.ProjOptionsNavigationPane.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ProjOptionsNavigationPane.Controls.Add(Me.ButtonCopyProjProps)
        Me.ProjOptionsNavigationPane.Controls.Add(Me.NavTree)
        Me.ProjOptionsNavigationPane.Key = "NavigationPane"
        Me.ProjOptionsNavigationPane.LargeImage = CType(resources.GetObject("ProjOptionsNavigationPane.LargeImage"), System.Drawing.Image)
        Me.ProjOptionsNavigationPane.Location = New System.Drawing.Point(-83, 362)
        Me.ProjOptionsNavigationPane.Name = "ProjOptionsNavigationPane"
        Me.ProjOptionsNavigationPane.Size = New System.Drawing.Size(174, 235)
        Me.ProjOptionsNavigationPane.SmallImage = CType(resources.GetObject("ProjOptionsNavigationPane.SmallImage"), System.Drawing.Image)
        Me.ProjOptionsNavigationPane.TabIndex = 1
        Me.ProjOptionsNavigationPane.Text = "Project Properties"
        '
        'ButtonCopyProjProps
        '
        Me.ButtonCopyProjProps.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonCopyProjProps.BackColor = System.Drawing.SystemColors.Window
        Me.ButtonCopyProjProps.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonCopyProjProps.Location = New System.Drawing.Point(51, 212)
        Me.ButtonCopyProjProps.Name = "ButtonCopyProjProps"
        Me.ButtonCopyProjProps.Size = New System.Drawing.Size(72, 19)
        Me.ButtonCopyProjProps.TabIndex = 4
        Me.ButtonCopyProjProps.Text = "Copy..."
        Me.ButtonCopyProjProps.UseVisualStyleBackColor = False
        '
        'PreferencesNavigationPane
        '
        Me.PreferencesNavigationPane.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PreferencesNavigationPane.Controls.Add(Me.ButtonResetPrefs)
        Me.PreferencesNavigationPane.Controls.Add(Me.ButtonImportPrefs)
        Me.PreferencesNavigationPane.Controls.Add(Me.ButtonExportPrefs)
        Me.PreferencesNavigationPane.Controls.Add(Me.PrefsTree)
        Me.PreferencesNavigationPane.Key = "NavigationPane"
        Me.PreferencesNavigationPane.LargeImage = CType(resources.GetObject("PreferencesNavigationPane.LargeImage"), System.Drawing.Image)
        Me.PreferencesNavigationPane.Location = New System.Drawing.Point(-71, 314)
        Me.PreferencesNavigationPane.Name = "PreferencesNavigationPane"
        Me.PreferencesNavigationPane.Size = New System.Drawing.Size(174, 235)
        Me.PreferencesNavigationPane.SmallImage = CType(resources.GetObject("PreferencesNavigationPane.SmallImage"), System.Drawing.Image)
        Me.PreferencesNavigationPane.TabIndex = 2
        Me.PreferencesNavigationPane.Text = "Options"
        '
        'ButtonResetPrefs
        '
        Me.ButtonResetPrefs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonResetPrefs.BackColor = System.Drawing.SystemColors.Window
        Me.ButtonResetPrefs.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonResetPrefs.Location = New System.Drawing.Point(8, 212)
        Me.ButtonResetPrefs.Name = "ButtonResetPrefs"
        Me.ButtonResetPrefs.Size = New System.Drawing.Size(45, 19)
        Me.ButtonResetPrefs.TabIndex = 3
        Me.ButtonResetPrefs.Text = "Reset"
        Me.ButtonResetPrefs.UseVisualStyleBackColor = False
        '
        'ButtonImportPrefs
        '
        Me.ButtonImportPrefs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonImportPrefs.BackColor = System.Drawing.SystemColors.Window
        Me.ButtonImportPrefs.BorderColor = System.Drawing.SystemColors.Control
        Me.ButtonImportPrefs.Location = New System.Drawing.Point(64, 212)
        Me.ButtonImportPrefs.Name = "ButtonImportPrefs"
        Me.ButtonImportPrefs.Size = New System.Drawing.Size(45, 19)
        Me.ButtonImportPrefs.TabIndex = 2
        Me.ButtonImportPrefs.Text = "Import"
        Me.ButtonImportPrefs.UseVisualStyleBackColor = False
        '
        'PanelProjectOptions
        '
        Me.PanelProjectOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output3)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output7)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_compile1)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output6)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output5)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output2)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output4)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_output1)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_compile4)
        Me.PanelProjectOptions.Controls.Add(Me.LabelDummyHelper)
        Me.PanelProjectOptions.Controls.Add(Me.DropDownButtonProjects)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_compile3)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_misc1)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_misc3)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_compile2)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_compile2b)
        Me.PanelProjectOptions.Controls.Add(Me.NavigationBarPanel_misc2)
        Me.PanelProjectOptions.Controls.Add(Me.ProfilesComboBox)
        Me.PanelProjectOptions.Controls.Add(Me.Label78)
        Me.PanelProjectOptions.Image = CType(resources.GetObject("PanelProjectOptions.Image"), System.Drawing.Image)
        Me.PanelProjectOptions.Location = New System.Drawing.Point(186, 8)
        Me.PanelProjectOptions.Name = "PanelProjectOptions"
        Office2003NavigationBarRenderer2.NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlDark, -90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer2.NavigationBarHeaderFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Office2003NavigationBarRenderer2.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer2.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.PanelProjectOptions.Renderer = Office2003NavigationBarRenderer2
        Me.PanelProjectOptions.Size = New System.Drawing.Size(406, 396)
        Me.PanelProjectOptions.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.ContentControl
        Me.PanelProjectOptions.TabIndex = 5
        Me.PanelProjectOptions.Text = "Project:"
        '
        'LabelDummyHelper
        '
        Me.LabelDummyHelper.AutoSize = True
        Me.LabelDummyHelper.Location = New System.Drawing.Point(54, 6)
        Me.LabelDummyHelper.Name = "LabelDummyHelper"
        Me.LabelDummyHelper.Size = New System.Drawing.Size(0, 13)
        Me.LabelDummyHelper.TabIndex = 18
        '
        'PanelPreferences
        '
        Me.PanelPreferences.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_miscprefs1)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment1)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_editor2)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_editor1)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment9)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_miscprefs2)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment3)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment11)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment10)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment2)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment8)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment7)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment6)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment5)
        Me.PanelPreferences.Controls.Add(Me.NavigationBarPanel_comment4)
        Me.PanelPreferences.Image = CType(resources.GetObject("PanelPreferences.Image"), System.Drawing.Image)
        Me.PanelPreferences.Location = New System.Drawing.Point(186, 8)
        Me.PanelPreferences.Name = "PanelPreferences"
        Office2003NavigationBarRenderer3.NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlDark, -90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer3.NavigationBarHeaderFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Office2003NavigationBarRenderer3.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer3.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.PanelPreferences.Renderer = Office2003NavigationBarRenderer3
        Me.PanelPreferences.Size = New System.Drawing.Size(406, 396)
        Me.PanelPreferences.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.ContentControl
        Me.PanelPreferences.TabIndex = 6
        Me.PanelPreferences.Text = "VSdocman Options"
        '
        'PanelCompile
        '
        Me.PanelCompile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelCompile.Controls.Add(Me.DropDownButtonProjects2)
        Me.PanelCompile.Image = CType(resources.GetObject("PanelCompile.Image"), System.Drawing.Image)
        Me.PanelCompile.Location = New System.Drawing.Point(186, 8)
        Me.PanelCompile.Name = "PanelCompile"
        Office2003NavigationBarRenderer4.NavigationBarHeaderBackgroundFill = New ActiproSoftware.Drawing.TwoColorLinearGradient(System.Drawing.SystemColors.ControlDarkDark, System.Drawing.SystemColors.ControlDark, -90.0!, ActiproSoftware.Drawing.TwoColorLinearGradientStyle.Linear, ActiproSoftware.Drawing.BackgroundFillRotationType.None)
        Office2003NavigationBarRenderer4.NavigationBarHeaderFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Office2003NavigationBarRenderer4.NavigationBarPanelBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Office2003NavigationBarRenderer4.NavigationPaneDefaultBackgroundFill = New ActiproSoftware.Drawing.SolidColorBackgroundFill(System.Drawing.SystemColors.Control)
        Me.PanelCompile.Renderer = Office2003NavigationBarRenderer4
        Me.PanelCompile.Size = New System.Drawing.Size(406, 22)
        Me.PanelCompile.Style = ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanelStyle.ContentControl
        Me.PanelCompile.TabIndex = 4
        Me.PanelCompile.Text = "Project:"
        '
        'ContextMenuStripProjects
        '
        Me.ContextMenuStripProjects.AutoSize = False
        Me.ContextMenuStripProjects.Name = "ContextMenuStripProjects"
        Me.ContextMenuStripProjects.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContextMenuStripProjects.ShowImageMargin = False
        Me.ContextMenuStripProjects.Size = New System.Drawing.Size(170, 26)
        '
        'VSdocmanMainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(598, 496)
        Me.Controls.Add(Me.PanelPreferences)
        Me.Controls.Add(Me.PanelProjectOptions)
        Me.Controls.Add(Me.PanelCompile)
        Me.Controls.Add(Me.NavigationBar1)
        Me.Controls.Add(Me.SolutionProfilesComboBox)
        Me.Controls.Add(Me.Label76)
        Me.Controls.Add(Me.RegisterBtn)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.ContextHelp.SetHelpKeyword(Me, "options.htm")
        Me.ContextHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(606, 530)
        Me.Name = "VSdocmanMainForm"
        Me.ContextHelp.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VSdocman"
        Me.Panel_misc1.ResumeLayout(False)
        Me.Panel_misc1.PerformLayout()
        Me.Panel_comment1.ResumeLayout(False)
        Me.Panel_comment1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel_compile1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.Panel_misc3.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox21.ResumeLayout(False)
        Me.Panel_editor1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_compile4.ResumeLayout(False)
        Me.Panel_compile4.PerformLayout()
        Me.Panel_misc4.ResumeLayout(False)
        Me.Panel_misc4.PerformLayout()
        Me.Panel_compile3.ResumeLayout(False)
        Me.Panel_comment2.ResumeLayout(False)
        Me.Panel_comment3.ResumeLayout(False)
        Me.Panel_output2.ResumeLayout(False)
        Me.Panel_misc0.ResumeLayout(False)
        Me.Panel_misc0.PerformLayout()
        Me.Panel_editor2.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.Panel_output3.ResumeLayout(False)
        Me.Panel_output3.PerformLayout()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.Panel_output1.ResumeLayout(False)
        Me.Panel_output1.PerformLayout()
        Me.Panel_compile2.ResumeLayout(False)
        Me.Panel_output5.ResumeLayout(False)
        Me.Panel_output5.PerformLayout()
        Me.Panel_output6.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel12.ResumeLayout(False)
        Me.Panel13.ResumeLayout(False)
        CType(Me.NavigationBarPanel_compile1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_compile1.ResumeLayout(False)
        CType(Me.NavigationBarPanel_misc2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_misc2.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output1.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output6.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output5.ResumeLayout(False)
        CType(Me.NavigationBarPanel_compile3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_compile3.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output4.ResumeLayout(False)
        CType(Me.NavigationBarPanel_compile4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_compile4.ResumeLayout(False)
        CType(Me.NavigationBarPanel_compile2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_compile2.ResumeLayout(False)
        CType(Me.NavigationBarPanel_misc3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_misc3.ResumeLayout(False)
        CType(Me.NavigationBarPanel_misc1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_misc1.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output3.ResumeLayout(False)
        CType(Me.NavigationBarPanel_output2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output2.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment10, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment10.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment9.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment8, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment8.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment7.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment6.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment5.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment4.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment2.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment3.ResumeLayout(False)
        CType(Me.NavigationBarPanel_miscprefs1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_miscprefs1.ResumeLayout(False)
        Me.NavigationBarPanel_miscprefs1.PerformLayout()
        CType(Me.NavigationBarPanel_comment1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment1.ResumeLayout(False)
        CType(Me.NavigationBarPanel_editor2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_editor2.ResumeLayout(False)
        CType(Me.NavigationBarPanel_editor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_editor1.ResumeLayout(False)
        CType(Me.NavigationBarPanel_compile2b, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_compile2b.ResumeLayout(False)
        CType(Me.NavigationBarPanel_miscprefs2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_miscprefs2.ResumeLayout(False)
        CType(Me.NumericUpDownDays, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NavigationBarPanel_output7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_output7.ResumeLayout(False)
        CType(Me.NavigationBarPanel_comment11, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBarPanel_comment11.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.NavigationBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavigationBar1.ResumeLayout(False)
        Me.CompileNavigationPane.ResumeLayout(False)
        Me.ProjOptionsNavigationPane.ResumeLayout(False)
        Me.PreferencesNavigationPane.ResumeLayout(False)
        CType(Me.PanelProjectOptions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelProjectOptions.ResumeLayout(False)
        Me.PanelProjectOptions.PerformLayout()
        CType(Me.PanelPreferences, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelPreferences.ResumeLayout(False)
        CType(Me.PanelCompile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCompile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
