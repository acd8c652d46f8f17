Partial Class VSdocmanMainForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VSdocmanMainForm))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Member Types")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Files")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Regex Filters")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Conditional Compilation")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Code Members", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4})
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("General")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Documentation Format")
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Custom Topics")
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Syntax & Source Code")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Platforms & Frameworks")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Enumerations")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Page Setup")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("File Names")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Context Help")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Output", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14})
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Root Namespace")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Custom Variables")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Miscellanous", New System.Windows.Forms.TreeNode() {TreeNode16, TreeNode17})
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("General")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("User-defined Tags")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Comments", New System.Windows.Forms.TreeNode() {TreeNode19, TreeNode20})
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Methods")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Constructors")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Properties")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Events")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Classes")
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Interfaces")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Structures")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Fields & Constants")
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Parameters")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Comment Templates", New System.Windows.Forms.TreeNode() {TreeNode22, TreeNode23, TreeNode24, TreeNode25, TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30})
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Editor Window")
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Others")
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Comment Editor", New System.Windows.Forms.TreeNode() {TreeNode32, TreeNode33})
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Environment")
        Dim TreeNode36 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Updates")
        Dim TreeNode37 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Miscellanous", New System.Windows.Forms.TreeNode() {TreeNode35, TreeNode36})
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.IconList = New System.Windows.Forms.ImageList(Me._components)
        Me.ContextHelp = New System.Windows.Forms.HelpProvider()
        Me.Panel_misc1 = New System.Windows.Forms.Panel()
        Me.FooterBox = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Panel_comment1 = New System.Windows.Forms.Panel()
        Me.XMLprefixBoxCs = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.XMLprefixBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Panel_compile1 = New System.Windows.Forms.Panel()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox22 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox43 = New System.Windows.Forms.CheckBox()
        Me.CheckBox42 = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.Panel_misc3 = New System.Windows.Forms.Panel()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.RadioButton9 = New System.Windows.Forms.RadioButton()
        Me.RadioButton10 = New System.Windows.Forms.RadioButton()
        Me.RadioButton11 = New System.Windows.Forms.RadioButton()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.CheckBox49 = New System.Windows.Forms.CheckBox()
        Me.CheckBox47 = New System.Windows.Forms.CheckBox()
        Me.CheckBox48 = New System.Windows.Forms.CheckBox()
        Me.CheckBox46 = New System.Windows.Forms.CheckBox()
        Me.CheckBox45 = New System.Windows.Forms.CheckBox()
        Me.CheckBox44 = New System.Windows.Forms.CheckBox()
        Me.Panel_editor1 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BgColorButton = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.BorderColorBtn = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CheckBox39 = New System.Windows.Forms.CheckBox()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.CheckBox38 = New System.Windows.Forms.CheckBox()
        Me.Panel_compile4 = New System.Windows.Forms.Panel()
        Me.RadioButton13 = New System.Windows.Forms.RadioButton()
        Me.RadioButton12 = New System.Windows.Forms.RadioButton()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.TextBox13 = New System.Windows.Forms.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Panel_misc4 = New System.Windows.Forms.Panel()
        Me.CustVar3Box = New System.Windows.Forms.TextBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.CustVar2Box = New System.Windows.Forms.TextBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.CustVar1Box = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel_compile3 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CheckBox21 = New System.Windows.Forms.CheckBox()
        Me.Panel_comment2 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorMethods = New MemberAutoCommentSettingsEditor()
        Me.Panel_comment3 = New System.Windows.Forms.Panel()
        Me.UserTagCollectionEditor1 = New UserTagCollectionEditor()
        Me.Panel_output2 = New System.Windows.Forms.Panel()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.RadioPrettyFiles = New System.Windows.Forms.RadioButton()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.RadioNumFiles = New System.Windows.Forms.RadioButton()
        Me.Panel_misc0 = New System.Windows.Forms.Panel()
        Me.RootNamespaceBox = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Panel_editor2 = New System.Windows.Forms.Panel()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.AutoUpdateCheck = New System.Windows.Forms.CheckBox()
        Me.AutoApplyCheck = New System.Windows.Forms.CheckBox()
        Me.ModelessEditorRadio = New System.Windows.Forms.RadioButton()
        Me.ModalEditorRadio = New System.Windows.Forms.RadioButton()
        Me.NavTree = New System.Windows.Forms.TreeView()
        Me.Panel_output3 = New System.Windows.Forms.Panel()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.NetForWindowsStoreAppsBox = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PortableClassLibraryBox = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.NetFrameworkClientProfileBox = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.OtherFrameworksBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.XnaFrameworkBox = New System.Windows.Forms.TextBox()
        Me.NetCframeworkBox = New System.Windows.Forms.TextBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.NetFrameworkBox = New System.Windows.Forms.TextBox()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.PlatformsBox = New System.Windows.Forms.TextBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.Panel_output1 = New System.Windows.Forms.Panel()
        Me.CheckBoxEmptyOutputFolder = New System.Windows.Forms.CheckBox()
        Me.HelpTitleBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.BrowseExtFilesBtn = New System.Windows.Forms.Button()
        Me.ExtFilesFoldertBox = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.BrowseOutputBtn = New System.Windows.Forms.Button()
        Me.OutputFolderBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel_compile2 = New System.Windows.Forms.Panel()
        Me.FilesStatisticsLabel = New System.Windows.Forms.Label()
        Me.FilesTree = New Zalnolor.Controls.TreeView3State()
        Me.FileIconList = New System.Windows.Forms.ImageList(Me._components)
        Me.DeselctAllBtn = New System.Windows.Forms.Button()
        Me.SelectAllBtn = New System.Windows.Forms.Button()
        Me.PrjNameLabel = New System.Windows.Forms.Label()
        Me.PrefsTree = New System.Windows.Forms.TreeView()
        Me.Panel_output5 = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TemplatesFolderBox = New System.Windows.Forms.TextBox()
        Me.TemplateLangCombo = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TemplateDescriptionBox = New System.Windows.Forms.TextBox()
        Me.Templateslist = New System.Windows.Forms.ListBox()
        Me.BrowseTemplBtn = New System.Windows.Forms.Button()
        Me.Panel_output6 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioEnumUnsorted = New System.Windows.Forms.RadioButton()
        Me.RadioEnumByValue = New System.Windows.Forms.RadioButton()
        Me.RadioEnumByName = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorConstructors = New MemberAutoCommentSettingsEditor()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorProperties = New MemberAutoCommentSettingsEditor()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorEvents = New MemberAutoCommentSettingsEditor()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorClasses = New MemberAutoCommentSettingsEditor()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorInterfaces = New MemberAutoCommentSettingsEditor()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorStructures = New MemberAutoCommentSettingsEditor()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorFields = New MemberAutoCommentSettingsEditor()
        Me.NavigationBarPanel_compile1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_misc2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output6 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output5 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_compile3 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output4 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_compile4 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_compile2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_misc3 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_misc1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output3 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_output2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment10 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment9 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment8 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment7 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment6 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment5 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment4 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_comment3 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_miscprefs1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.HhcExeBox = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.BtnAutoFindHhcExe = New System.Windows.Forms.Button()
        Me.BtnBrowseHhcExe = New System.Windows.Forms.Button()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.HxCompBox = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.NavigationBarPanel_comment1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_editor2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_editor1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.NavigationBarPanel_compile2b = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.RegexFilterCollectionEditor1 = New RegexFilterCollectionEditor()
        Me.NavigationBarPanel_miscprefs2 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.NumericUpDownDays = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxAutoUpdates = New System.Windows.Forms.CheckBox()
        Me.ButtonCheckUpdates = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NavigationBarPanel_output7 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.TopicCollectionEditor1 = New TopicCollectionEditor()
        Me.NavigationBarPanel_comment11 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.CommentSettingsEditorParameters = New MemberAutoCommentSettingsEditor()
        Me.HoverTips = New System.Windows.Forms.ToolTip(Me._components)
        Me.RegisterBtn = New System.Windows.Forms.Button()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.CompileButton = New Zalnolor.Controls.FlatButton()
        Me.CompileSoluToOneButton = New Zalnolor.Controls.FlatButton()
        Me.CompileSoluButton = New Zalnolor.Controls.FlatButton()
        Me.DropDownButtonProjects = New Zalnolor.Controls.DropDownButton()
        Me.DropDownButtonProjects2 = New Zalnolor.Controls.DropDownButton()
        Me.ButtonExportPrefs = New Zalnolor.Controls.FlatButton()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.FileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ProfilesComboBox = New System.Windows.Forms.ComboBox()
        Me.SolutionProfilesComboBox = New System.Windows.Forms.ComboBox()
        Me.NavigationBar1 = New ActiproSoftware.UIStudio.NavigationBar.NavigationBar()
        Me.CompileNavigationPane = New ActiproSoftware.UIStudio.NavigationBar.NavigationPane()
        Me.ProjOptionsNavigationPane = New ActiproSoftware.UIStudio.NavigationBar.NavigationPane()
        Me.ButtonCopyProjProps = New Zalnolor.Controls.FlatButton()
        Me.PreferencesNavigationPane = New ActiproSoftware.UIStudio.NavigationBar.NavigationPane()
        Me.ButtonResetPrefs = New Zalnolor.Controls.FlatButton()
        Me.ButtonImportPrefs = New Zalnolor.Controls.FlatButton()
        Me.PanelProjectOptions = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.LabelDummyHelper = New System.Windows.Forms.Label()
        Me.PanelPreferences = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.PanelCompile = New ActiproSoftware.UIStudio.NavigationBar.NavigationBarPanel()
        Me.ContextMenuStripProjects = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.Panel_misc1.SuspendLayout()
        Me.Panel_comment1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel_compile1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel_misc3.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.Panel_editor1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_compile4.SuspendLayout()
        Me.Panel_misc4.SuspendLayout()
        Me.Panel_compile3.SuspendLayout()
        Me.Panel_comment2.SuspendLayout()
        Me.Panel_comment3.SuspendLayout()
        Me.Panel_output2.SuspendLayout()
        Me.Panel_misc0.SuspendLayout()
        Me.Panel_editor2.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.Panel_output3.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.Panel_output1.SuspendLayout()
        Me.Panel_compile2.SuspendLayout()
        Me.Panel_output5.SuspendLayout()
        Me.Panel_output6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel13.SuspendLayout()
        CType(Me.NavigationBarPanel_compile1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_compile1.SuspendLayout()
        CType(Me.NavigationBarPanel_misc2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_misc2.SuspendLayout()
        CType(Me.NavigationBarPanel_output1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output1.SuspendLayout()
        CType(Me.NavigationBarPanel_output6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output6.SuspendLayout()
        CType(Me.NavigationBarPanel_output5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output5.SuspendLayout()
        CType(Me.NavigationBarPanel_compile3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_compile3.SuspendLayout()
        CType(Me.NavigationBarPanel_output4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output4.SuspendLayout()
        CType(Me.NavigationBarPanel_compile4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_compile4.SuspendLayout()
        CType(Me.NavigationBarPanel_compile2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_compile2.SuspendLayout()
        CType(Me.NavigationBarPanel_misc3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_misc3.SuspendLayout()
        CType(Me.NavigationBarPanel_misc1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_misc1.SuspendLayout()
        CType(Me.NavigationBarPanel_output3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output3.SuspendLayout()
        CType(Me.NavigationBarPanel_output2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output2.SuspendLayout()
        CType(Me.NavigationBarPanel_comment10, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment10.SuspendLayout()
        CType(Me.NavigationBarPanel_comment9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment9.SuspendLayout()
        CType(Me.NavigationBarPanel_comment8, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment8.SuspendLayout()
        CType(Me.NavigationBarPanel_comment7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment7.SuspendLayout()
        CType(Me.NavigationBarPanel_comment6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment6.SuspendLayout()
        CType(Me.NavigationBarPanel_comment5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment5.SuspendLayout()
        CType(Me.NavigationBarPanel_comment4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment4.SuspendLayout()
        CType(Me.NavigationBarPanel_comment2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment2.SuspendLayout()
        CType(Me.NavigationBarPanel_comment3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment3.SuspendLayout()
        CType(Me.NavigationBarPanel_miscprefs1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_miscprefs1.SuspendLayout()
        CType(Me.NavigationBarPanel_comment1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment1.SuspendLayout()
        CType(Me.NavigationBarPanel_editor2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_editor2.SuspendLayout()
        CType(Me.NavigationBarPanel_editor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_editor1.SuspendLayout()
        CType(Me.NavigationBarPanel_compile2b, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_compile2b.SuspendLayout()
        CType(Me.NavigationBarPanel_miscprefs2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_miscprefs2.SuspendLayout()
        CType(Me.NumericUpDownDays, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NavigationBarPanel_output7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_output7.SuspendLayout()
        CType(Me.NavigationBarPanel_comment11, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBarPanel_comment11.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.NavigationBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavigationBar1.SuspendLayout()
        Me.CompileNavigationPane.SuspendLayout()
        Me.ProjOptionsNavigationPane.SuspendLayout()
        Me.PreferencesNavigationPane.SuspendLayout()
        CType(Me.PanelProjectOptions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelProjectOptions.SuspendLayout()
        CType(Me.PanelPreferences, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelPreferences.SuspendLayout()
        CType(Me.PanelCompile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCompile.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(352, 464)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(432, 464)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(512, 464)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 24)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "Help"
        '
        'IconList
        '
        Me.IconList.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconList.TransparentColor = System.Drawing.Color.Transparent
        Me.IconList.Images.SetKeyName(0, "")
        Me.IconList.Images.SetKeyName(1, "")
        Me.IconList.Images.SetKeyName(2, "")
        Me.IconList.Images.SetKeyName(3, "")
        '
        'ContextHelp
        '
        Me.ContextHelp.HelpNamespace = "vsdocman.chm"
        '
        'Panel_misc1
        '
        Me.Panel_misc1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_misc1.Controls.Add(Me.FooterBox)
        Me.Panel_misc1.Controls.Add(Me.Label47)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_misc1, "miscellanousopt_1.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_misc1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc1.Location = New System.Drawing.Point(0, 24)
        Me.Panel_misc1.Name = "Panel_misc1"
        Me.ContextHelp.SetShowHelp(Me.Panel_misc1, True)
        Me.Panel_misc1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc1.TabIndex = 0
        '
        'FooterBox
        '
        Me.FooterBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.FooterBox.Location = New System.Drawing.Point(8, 32)
        Me.FooterBox.Name = "FooterBox"
        Me.FooterBox.Size = New System.Drawing.Size(380, 20)
        Me.FooterBox.TabIndex = 3
        Me.HoverTips.SetToolTip(Me.FooterBox, "Text on page footer")
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(8, 16)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(236, 16)
        Me.Label47.TabIndex = 2
        Me.Label47.Text = "Page footer text:"
        '
        'Panel_comment1
        '
        Me.Panel_comment1.Controls.Add(Me.XMLprefixBoxCs)
        Me.Panel_comment1.Controls.Add(Me.Label68)
        Me.Panel_comment1.Controls.Add(Me.XMLprefixBox)
        Me.Panel_comment1.Controls.Add(Me.Label13)
        Me.Panel_comment1.Controls.Add(Me.Panel1)
        Me.Panel_comment1.Controls.Add(Me.Label11)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_comment1, "commentopt_1.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_comment1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment1.Location = New System.Drawing.Point(0, 24)
        Me.Panel_comment1.Name = "Panel_comment1"
        Me.ContextHelp.SetShowHelp(Me.Panel_comment1, True)
        Me.Panel_comment1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_comment1.TabIndex = 0
        '
        'XMLprefixBoxCs
        '
        Me.XMLprefixBoxCs.Location = New System.Drawing.Point(200, 144)
        Me.XMLprefixBoxCs.Name = "XMLprefixBoxCs"
        Me.XMLprefixBoxCs.Size = New System.Drawing.Size(88, 20)
        Me.XMLprefixBoxCs.TabIndex = 2
        Me.XMLprefixBoxCs.Text = "///"
        Me.HoverTips.SetToolTip(Me.XMLprefixBoxCs, "Comment prefix of XML comments, including initial //")
        '
        'Label68
        '
        Me.Label68.Location = New System.Drawing.Point(16, 152)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(156, 16)
        Me.Label68.TabIndex = 5
        Me.Label68.Text = "C# XML Comment line prefix:"
        '
        'XMLprefixBox
        '
        Me.XMLprefixBox.Location = New System.Drawing.Point(200, 112)
        Me.XMLprefixBox.Name = "XMLprefixBox"
        Me.XMLprefixBox.Size = New System.Drawing.Size(88, 20)
        Me.XMLprefixBox.TabIndex = 1
        Me.XMLprefixBox.Text = "'''"
        Me.HoverTips.SetToolTip(Me.XMLprefixBox, "Comment prefix of XML comments, including initial apostrophe")
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(156, 16)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "VB XML Comment line prefix:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RadioButton4)
        Me.Panel1.Controls.Add(Me.RadioButton3)
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Location = New System.Drawing.Point(16, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(372, 72)
        Me.Panel1.TabIndex = 0
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(16, 36)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(260, 18)
        Me.RadioButton4.TabIndex = 2
        Me.RadioButton4.Text = "Old @-style comments"
        Me.HoverTips.SetToolTip(Me.RadioButton4, "VSdocman recognizes only @-style comments")
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(16, 20)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(260, 18)
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.Text = "XML comments"
        Me.HoverTips.SetToolTip(Me.RadioButton3, "VSdocman recognizes only XML comments")
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(16, 52)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(260, 18)
        Me.RadioButton2.TabIndex = 3
        Me.RadioButton2.Text = "Both types of comments"
        Me.HoverTips.SetToolTip(Me.RadioButton2, "VBdocman recognizes both XML and @-style comments")
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(16, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(260, 18)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "None comments"
        Me.HoverTips.SetToolTip(Me.RadioButton1, "VSdocman ignores all comments")
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 8)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(256, 16)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "VSdocman recognizes:"
        '
        'Panel_compile1
        '
        Me.Panel_compile1.Controls.Add(Me.GroupBox5)
        Me.Panel_compile1.Controls.Add(Me.CheckBox43)
        Me.Panel_compile1.Controls.Add(Me.CheckBox42)
        Me.Panel_compile1.Controls.Add(Me.GroupBox6)
        Me.Panel_compile1.Controls.Add(Me.CheckBox7)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_compile1, "compileopt_1.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_compile1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile1.Location = New System.Drawing.Point(0, 24)
        Me.Panel_compile1.Name = "Panel_compile1"
        Me.ContextHelp.SetShowHelp(Me.Panel_compile1, True)
        Me.Panel_compile1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile1.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.CheckBox17)
        Me.GroupBox5.Controls.Add(Me.CheckBox11)
        Me.GroupBox5.Controls.Add(Me.CheckBox14)
        Me.GroupBox5.Controls.Add(Me.CheckBox6)
        Me.GroupBox5.Controls.Add(Me.CheckBox22)
        Me.GroupBox5.Controls.Add(Me.CheckBox15)
        Me.GroupBox5.Controls.Add(Me.CheckBox16)
        Me.GroupBox5.Controls.Add(Me.CheckBox13)
        Me.GroupBox5.Controls.Add(Me.CheckBox12)
        Me.GroupBox5.Controls.Add(Me.CheckBox10)
        Me.GroupBox5.Controls.Add(Me.CheckBox18)
        Me.GroupBox5.Controls.Add(Me.CheckBox9)
        Me.GroupBox5.Controls.Add(Me.CheckBox8)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 120)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(384, 136)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Members"
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(184, 67)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox17.TabIndex = 10
        Me.CheckBox17.Text = "extern methods (Declare)"
        Me.HoverTips.SetToolTip(Me.CheckBox17, "Compile topics for methods marked with extern keyword (Declare in VB)")
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(8, 83)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox11.TabIndex = 4
        Me.CheckBox11.Text = "Properties"
        Me.HoverTips.SetToolTip(Me.CheckBox11, "Compile topics for properties")
        '
        'CheckBox14
        '
        Me.CheckBox14.Location = New System.Drawing.Point(8, 35)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox14.TabIndex = 1
        Me.CheckBox14.Text = "Forms"
        Me.HoverTips.SetToolTip(Me.CheckBox14, "Compile topics for forms")
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(8, 19)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox6.TabIndex = 0
        Me.CheckBox6.Text = "Classes"
        Me.HoverTips.SetToolTip(Me.CheckBox6, "Compile topics for classes")
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(184, 19)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox22.TabIndex = 7
        Me.CheckBox22.Text = "Interfaces"
        Me.HoverTips.SetToolTip(Me.CheckBox22, "Compile topics for interfaces")
        '
        'CheckBox15
        '
        Me.CheckBox15.Location = New System.Drawing.Point(184, 35)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox15.TabIndex = 8
        Me.CheckBox15.Text = "Structures"
        Me.HoverTips.SetToolTip(Me.CheckBox15, "Compile topics for structures")
        '
        'CheckBox16
        '
        Me.CheckBox16.Location = New System.Drawing.Point(184, 51)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox16.TabIndex = 9
        Me.CheckBox16.Text = "Enumerations"
        Me.HoverTips.SetToolTip(Me.CheckBox16, "Compile topics for enumerations")
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(8, 51)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox13.TabIndex = 2
        Me.CheckBox13.Text = "Modules (VB only)"
        Me.HoverTips.SetToolTip(Me.CheckBox13, "Compile topics for modules")
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(8, 67)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox12.TabIndex = 3
        Me.CheckBox12.Text = "Methods/Functions"
        Me.HoverTips.SetToolTip(Me.CheckBox12, "Compile topics for methods and functions")
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(8, 99)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox10.TabIndex = 5
        Me.CheckBox10.Text = "Events"
        Me.HoverTips.SetToolTip(Me.CheckBox10, "Compile topics for events")
        '
        'CheckBox18
        '
        Me.CheckBox18.Location = New System.Drawing.Point(184, 83)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox18.TabIndex = 11
        Me.CheckBox18.Text = "Delegates"
        Me.HoverTips.SetToolTip(Me.CheckBox18, "Compile topics for delegates")
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(8, 115)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox9.TabIndex = 6
        Me.CheckBox9.Text = "Variables (fields)"
        Me.HoverTips.SetToolTip(Me.CheckBox9, "Compile topics for variables")
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(184, 99)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox8.TabIndex = 12
        Me.CheckBox8.Text = "Constants"
        Me.HoverTips.SetToolTip(Me.CheckBox8, "Compile topics for constants")
        '
        'CheckBox43
        '
        Me.CheckBox43.Location = New System.Drawing.Point(16, 288)
        Me.CheckBox43.Name = "CheckBox43"
        Me.CheckBox43.Size = New System.Drawing.Size(352, 18)
        Me.CheckBox43.TabIndex = 4
        Me.CheckBox43.Text = "List inherited members in ""class members"" topic"
        Me.HoverTips.SetToolTip(Me.CheckBox43, "List also inherited members (methods, properties and events) in class members topic.")
        '
        'CheckBox42
        '
        Me.CheckBox42.Location = New System.Drawing.Point(16, 272)
        Me.CheckBox42.Name = "CheckBox42"
        Me.CheckBox42.Size = New System.Drawing.Size(352, 18)
        Me.CheckBox42.TabIndex = 3
        Me.CheckBox42.Text = "List forms under separate ""Forms"" instead of ""Classes"" category"
        Me.HoverTips.SetToolTip(Me.CheckBox42, "Create separate ""Forms"" category in resulting documentation if checked. Otherwise the forms will be listed under ""Classes"" category.")
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBox5)
        Me.GroupBox6.Controls.Add(Me.CheckBox4)
        Me.GroupBox6.Controls.Add(Me.CheckBox2)
        Me.GroupBox6.Controls.Add(Me.CheckBox3)
        Me.GroupBox6.Controls.Add(Me.CheckBox1)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(384, 72)
        Me.GroupBox6.TabIndex = 1
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Accessibility"
        '
        'CheckBox5
        '
        Me.CheckBox5.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox5.Location = New System.Drawing.Point(152, 36)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(228, 32)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "internal protected (Protected Friend)"
        Me.CheckBox5.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.HoverTips.SetToolTip(Me.CheckBox5, "Compile internal protected (protected friend in VB) members")
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(152, 20)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(172, 18)
        Me.CheckBox4.TabIndex = 3
        Me.CheckBox4.Text = "protected"
        Me.HoverTips.SetToolTip(Me.CheckBox4, "Compile protected members")
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(8, 36)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(264, 18)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "private"
        Me.HoverTips.SetToolTip(Me.CheckBox2, "Compile private members")
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(8, 52)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(176, 18)
        Me.CheckBox3.TabIndex = 2
        Me.CheckBox3.Text = "internal (Friend)"
        Me.HoverTips.SetToolTip(Me.CheckBox3, "Compile internal (Friend in VB) members")
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(264, 18)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "public"
        Me.HoverTips.SetToolTip(Me.CheckBox1, "Compile public members")
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(16, 8)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(264, 18)
        Me.CheckBox7.TabIndex = 0
        Me.CheckBox7.Text = "Compile also non-commented members"
        Me.HoverTips.SetToolTip(Me.CheckBox7, "Compile also members that are not commented using XML comment or @-style comments")
        '
        'Panel_misc3
        '
        Me.Panel_misc3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_misc3.Controls.Add(Me.GroupBox15)
        Me.Panel_misc3.Controls.Add(Me.GroupBox21)
        Me.Panel_misc3.Controls.Add(Me.CheckBox45)
        Me.Panel_misc3.Controls.Add(Me.CheckBox44)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_misc3, "miscellanousopt_3.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_misc3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc3.Location = New System.Drawing.Point(0, 24)
        Me.Panel_misc3.Name = "Panel_misc3"
        Me.ContextHelp.SetShowHelp(Me.Panel_misc3, True)
        Me.Panel_misc3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc3.TabIndex = 0
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.RadioButton9)
        Me.GroupBox15.Controls.Add(Me.RadioButton10)
        Me.GroupBox15.Controls.Add(Me.RadioButton11)
        Me.GroupBox15.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(380, 76)
        Me.GroupBox15.TabIndex = 2
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Include source code in documentation"
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(16, 20)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(240, 18)
        Me.RadioButton9.TabIndex = 2
        Me.RadioButton9.Text = "Never"
        Me.HoverTips.SetToolTip(Me.RadioButton9, "Don't include source code for any member")
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(16, 38)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(240, 18)
        Me.RadioButton10.TabIndex = 0
        Me.RadioButton10.Text = "Always"
        Me.HoverTips.SetToolTip(Me.RadioButton10, "Include source code for every member")
        '
        'RadioButton11
        '
        Me.RadioButton11.Location = New System.Drawing.Point(16, 56)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(316, 18)
        Me.RadioButton11.TabIndex = 1
        Me.RadioButton11.Text = "According to <includesource> tag"
        Me.HoverTips.SetToolTip(Me.RadioButton11, "Include source code only for members with ""includesource"" yes tag")
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.CheckBox49)
        Me.GroupBox21.Controls.Add(Me.CheckBox47)
        Me.GroupBox21.Controls.Add(Me.CheckBox48)
        Me.GroupBox21.Controls.Add(Me.CheckBox46)
        Me.GroupBox21.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(380, 68)
        Me.GroupBox21.TabIndex = 0
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "Generate syntax in the following languages"
        '
        'CheckBox49
        '
        Me.CheckBox49.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox49.Location = New System.Drawing.Point(112, 24)
        Me.CheckBox49.Name = "CheckBox49"
        Me.CheckBox49.Size = New System.Drawing.Size(104, 18)
        Me.CheckBox49.TabIndex = 2
        Me.CheckBox49.Text = "C++"
        Me.CheckBox49.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'CheckBox47
        '
        Me.CheckBox47.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox47.Location = New System.Drawing.Point(8, 48)
        Me.CheckBox47.Name = "CheckBox47"
        Me.CheckBox47.Size = New System.Drawing.Size(104, 18)
        Me.CheckBox47.TabIndex = 1
        Me.CheckBox47.Text = "C#"
        Me.CheckBox47.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'CheckBox48
        '
        Me.CheckBox48.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox48.Location = New System.Drawing.Point(112, 48)
        Me.CheckBox48.Name = "CheckBox48"
        Me.CheckBox48.Size = New System.Drawing.Size(104, 18)
        Me.CheckBox48.TabIndex = 3
        Me.CheckBox48.Text = "JScript"
        Me.CheckBox48.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'CheckBox46
        '
        Me.CheckBox46.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox46.Location = New System.Drawing.Point(8, 24)
        Me.CheckBox46.Name = "CheckBox46"
        Me.CheckBox46.Size = New System.Drawing.Size(104, 18)
        Me.CheckBox46.TabIndex = 0
        Me.CheckBox46.Text = "VB .NET"
        Me.CheckBox46.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'CheckBox45
        '
        Me.CheckBox45.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CheckBox45.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox45.Location = New System.Drawing.Point(16, 88)
        Me.CheckBox45.Name = "CheckBox45"
        Me.CheckBox45.Size = New System.Drawing.Size(352, 48)
        Me.CheckBox45.TabIndex = 1
        Me.CheckBox45.Text = "Remove attributes from declarations in Syntax section"
        Me.CheckBox45.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.HoverTips.SetToolTip(Me.CheckBox45, "If checked, member attributes will not be listed in Syntax section")
        '
        'CheckBox44
        '
        Me.CheckBox44.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CheckBox44.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox44.Location = New System.Drawing.Point(24, 216)
        Me.CheckBox44.Name = "CheckBox44"
        Me.CheckBox44.Size = New System.Drawing.Size(352, 48)
        Me.CheckBox44.TabIndex = 3
        Me.CheckBox44.Text = "Remove line continuations from source code and join split lines (VB only)"
        Me.CheckBox44.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.HoverTips.SetToolTip(Me.CheckBox44, "Makes one line from all broken lines in source code in resulting documentation")
        '
        'Panel_editor1
        '
        Me.Panel_editor1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_editor1.Controls.Add(Me.GroupBox2)
        Me.Panel_editor1.Controls.Add(Me.CheckBox39)
        Me.Panel_editor1.Controls.Add(Me.NumericUpDown1)
        Me.Panel_editor1.Controls.Add(Me.Label30)
        Me.Panel_editor1.Controls.Add(Me.CheckBox38)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_editor1, "comeditoroptions.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_editor1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_editor1.Location = New System.Drawing.Point(0, 24)
        Me.Panel_editor1.Name = "Panel_editor1"
        Me.ContextHelp.SetShowHelp(Me.Panel_editor1, True)
        Me.Panel_editor1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_editor1.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BgColorButton)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.BorderColorBtn)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 129)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(365, 141)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Highlighting of Editable Regions"
        '
        'BgColorButton
        '
        Me.BgColorButton.BackColor = System.Drawing.SystemColors.Control
        Me.BgColorButton.Location = New System.Drawing.Point(228, 81)
        Me.BgColorButton.Name = "BgColorButton"
        Me.BgColorButton.Size = New System.Drawing.Size(62, 33)
        Me.BgColorButton.TabIndex = 3
        Me.BgColorButton.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(13, 81)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(209, 34)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Non-editable area background color:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BorderColorBtn
        '
        Me.BorderColorBtn.BackColor = System.Drawing.SystemColors.Control
        Me.BorderColorBtn.Location = New System.Drawing.Point(228, 27)
        Me.BorderColorBtn.Name = "BorderColorBtn"
        Me.BorderColorBtn.Size = New System.Drawing.Size(62, 33)
        Me.BorderColorBtn.TabIndex = 1
        Me.BorderColorBtn.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(13, 27)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(209, 34)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Editable region border color:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox39
        '
        Me.CheckBox39.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CheckBox39.Location = New System.Drawing.Point(12, 68)
        Me.CheckBox39.Name = "CheckBox39"
        Me.CheckBox39.Size = New System.Drawing.Size(332, 36)
        Me.CheckBox39.TabIndex = 3
        Me.CheckBox39.Text = "Show $EOL$ as new line. Write new line as $EOL$."
        Me.HoverTips.SetToolTip(Me.CheckBox39, "Show $EOL$ in comments as new line in Comment editor. Write new line from Comment editor as $EOL$ in comments. New lines in comments are ignored.")
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(164, 36)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown1.TabIndex = 2
        Me.NumericUpDown1.Value = New Decimal(New Integer() {55, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(28, 40)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(140, 16)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Line length (in characters):"
        '
        'CheckBox38
        '
        Me.CheckBox38.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CheckBox38.Location = New System.Drawing.Point(12, 12)
        Me.CheckBox38.Name = "CheckBox38"
        Me.CheckBox38.Size = New System.Drawing.Size(284, 16)
        Me.CheckBox38.TabIndex = 0
        Me.CheckBox38.Text = "Word wrap in source code comments"
        Me.HoverTips.SetToolTip(Me.CheckBox38, "Break the comment lines in source code to the specified length")
        '
        'Panel_compile4
        '
        Me.Panel_compile4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_compile4.Controls.Add(Me.RadioButton13)
        Me.Panel_compile4.Controls.Add(Me.RadioButton12)
        Me.Panel_compile4.Controls.Add(Me.Label56)
        Me.Panel_compile4.Controls.Add(Me.TextBox13)
        Me.Panel_compile4.Controls.Add(Me.Label55)
        Me.Panel_compile4.Controls.Add(Me.Label54)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_compile4, "compileopt_4.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_compile4, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile4.Location = New System.Drawing.Point(0, 24)
        Me.Panel_compile4.Name = "Panel_compile4"
        Me.ContextHelp.SetShowHelp(Me.Panel_compile4, True)
        Me.Panel_compile4.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile4.TabIndex = 0
        '
        'RadioButton13
        '
        Me.RadioButton13.Location = New System.Drawing.Point(8, 88)
        Me.RadioButton13.Name = "RadioButton13"
        Me.RadioButton13.Size = New System.Drawing.Size(360, 20)
        Me.RadioButton13.TabIndex = 3
        Me.RadioButton13.TabStop = True
        Me.RadioButton13.Text = "Don't use conditional compilation and compile everything"
        Me.HoverTips.SetToolTip(Me.RadioButton13, "Ignore conditional compilation constants in comments")
        '
        'RadioButton12
        '
        Me.RadioButton12.Location = New System.Drawing.Point(8, 16)
        Me.RadioButton12.Name = "RadioButton12"
        Me.RadioButton12.Size = New System.Drawing.Size(360, 20)
        Me.RadioButton12.TabIndex = 1
        Me.RadioButton12.TabStop = True
        Me.RadioButton12.Text = "Use conditional compilation"
        Me.HoverTips.SetToolTip(Me.RadioButton12, "Use conditional compilation constants")
        '
        'Label56
        '
        Me.Label56.Location = New System.Drawing.Point(8, 168)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(304, 16)
        Me.Label56.TabIndex = 5
        Me.Label56.Text = "Example: internal, enduser"
        '
        'TextBox13
        '
        Me.TextBox13.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.TextBox13.Location = New System.Drawing.Point(8, 144)
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(320, 20)
        Me.TextBox13.TabIndex = 4
        Me.HoverTips.SetToolTip(Me.TextBox13, "Comma separated list of conditional compilation constants")
        '
        'Label55
        '
        Me.Label55.Location = New System.Drawing.Point(8, 128)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(304, 16)
        Me.Label55.TabIndex = 2
        Me.Label55.Text = "Custom conditional compilation constants:"
        '
        'Label54
        '
        Me.Label54.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label54.Location = New System.Drawing.Point(48, 32)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(320, 56)
        Me.Label54.TabIndex = 0
        Me.Label54.Text = "For faster compilation performance check this only if you use conditional compilation constants in your comments in <compilewhen> tags."
        '
        'Panel_misc4
        '
        Me.Panel_misc4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_misc4.Controls.Add(Me.CustVar3Box)
        Me.Panel_misc4.Controls.Add(Me.Label53)
        Me.Panel_misc4.Controls.Add(Me.CustVar2Box)
        Me.Panel_misc4.Controls.Add(Me.Label52)
        Me.Panel_misc4.Controls.Add(Me.CustVar1Box)
        Me.Panel_misc4.Controls.Add(Me.Label50)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_misc4, "miscellanousopt_4.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_misc4, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc4.Location = New System.Drawing.Point(0, 24)
        Me.Panel_misc4.Name = "Panel_misc4"
        Me.ContextHelp.SetShowHelp(Me.Panel_misc4, True)
        Me.Panel_misc4.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc4.TabIndex = 0
        '
        'CustVar3Box
        '
        Me.CustVar3Box.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CustVar3Box.Location = New System.Drawing.Point(8, 144)
        Me.CustVar3Box.Name = "CustVar3Box"
        Me.CustVar3Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar3Box.TabIndex = 5
        Me.HoverTips.SetToolTip(Me.CustVar3Box, "Custom string that can be used in templates as $CUSTOM-VAR3$ value.")
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(8, 128)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(224, 20)
        Me.Label53.TabIndex = 4
        Me.Label53.Text = "Custom variable 3 ($CUSTOM-VAR3$):"
        '
        'CustVar2Box
        '
        Me.CustVar2Box.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CustVar2Box.Location = New System.Drawing.Point(8, 88)
        Me.CustVar2Box.Name = "CustVar2Box"
        Me.CustVar2Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar2Box.TabIndex = 3
        Me.HoverTips.SetToolTip(Me.CustVar2Box, "Custom string that can be used in templates as $CUSTOM-VAR2$ value.")
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(8, 72)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(224, 20)
        Me.Label52.TabIndex = 2
        Me.Label52.Text = "Custom variable 2 ($CUSTOM-VAR2$):"
        '
        'CustVar1Box
        '
        Me.CustVar1Box.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CustVar1Box.Location = New System.Drawing.Point(8, 32)
        Me.CustVar1Box.Name = "CustVar1Box"
        Me.CustVar1Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar1Box.TabIndex = 1
        Me.HoverTips.SetToolTip(Me.CustVar1Box, "Custom string that can be used in templates as $CUSTOM-VAR1$ value.")
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(8, 16)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(224, 20)
        Me.Label50.TabIndex = 0
        Me.Label50.Text = "Custom variable 1 ($CUSTOM-VAR1$):"
        '
        'Panel_compile3
        '
        Me.Panel_compile3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_compile3.Controls.Add(Me.Label4)
        Me.Panel_compile3.Controls.Add(Me.Label2)
        Me.Panel_compile3.Controls.Add(Me.Label1)
        Me.Panel_compile3.Controls.Add(Me.CheckBox21)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_compile3, "compileopt_3.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_compile3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile3.Location = New System.Drawing.Point(0, 24)
        Me.Panel_compile3.Name = "Panel_compile3"
        Me.ContextHelp.SetShowHelp(Me.Panel_compile3, True)
        Me.Panel_compile3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label4.Location = New System.Drawing.Point(24, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(344, 56)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "For a C# project, on the Project menu, click Properties and then Build tab. On the Build page, select XML documentation file."
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label2.Location = New System.Drawing.Point(24, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(344, 56)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "For a Visual Basic project, on the Project menu, click Properties and then Compile tab. On the Compile page, select Generate XML documentation file."
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 56)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'CheckBox21
        '
        Me.CheckBox21.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CheckBox21.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox21.Location = New System.Drawing.Point(8, 12)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(360, 40)
        Me.CheckBox21.TabIndex = 0
        Me.CheckBox21.Text = "Generate XML documentation file for IntelliSense Quick Info and description in Object Browser"
        Me.CheckBox21.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.HoverTips.SetToolTip(Me.CheckBox21, "Generates special XML file which allows automatic displaying of member description using IntelliSense or Object Browser")
        '
        'Panel_comment2
        '
        Me.Panel_comment2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_comment2.Controls.Add(Me.CommentSettingsEditorMethods)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_comment2, "commentopt_2.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_comment2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment2.Location = New System.Drawing.Point(0, 24)
        Me.Panel_comment2.Name = "Panel_comment2"
        Me.ContextHelp.SetShowHelp(Me.Panel_comment2, True)
        Me.Panel_comment2.Size = New System.Drawing.Size(396, 336)
        Me.Panel_comment2.TabIndex = 0
        '
        'CommentSettingsEditorMethods
        '
        Me.CommentSettingsEditorMethods.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.CommentSettingsEditorMethods.Settings = Nothing
        Me.CommentSettingsEditorMethods.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.CommentSettingsEditorMethods.Location = New System.Drawing.Point(0, 0)
        Me.CommentSettingsEditorMethods.SettingsKind = MemberAutoCommentSettingsEditor.AutoCommentSettingsKind.methods
        Me.CommentSettingsEditorMethods.Name = "CommentSettingsEditorMethods"
        Me.CommentSettingsEditorMethods.Size = New System.Drawing.Size(400, 336)
        Me.CommentSettingsEditorMethods.TabIndex = 0
        '
        'Panel_comment3
        '
        Me.Panel_comment3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_comment3.Controls.Add(Me.UserTagCollectionEditor1)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_comment3, "commentopt_3.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_comment3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment3.Location = New System.Drawing.Point(0, 24)
        Me.Panel_comment3.Name = "Panel_comment3"
        Me.ContextHelp.SetShowHelp(Me.Panel_comment3, True)
        Me.Panel_comment3.Size = New System.Drawing.Size(396, 336)
        Me.Panel_comment3.TabIndex = 0
        '
        'UserTagCollectionEditor1
        '
        Me.UserTagCollectionEditor1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.UserTagCollectionEditor1.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.UserTagCollectionEditor1.Location = New System.Drawing.Point(8, 8)
        Me.UserTagCollectionEditor1.Name = "UserTagCollectionEditor1"
        Me.UserTagCollectionEditor1.Size = New System.Drawing.Size(392, 328)
        Me.UserTagCollectionEditor1.TabIndex = 0
        '
        'Panel_output2
        '
        Me.Panel_output2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_output2.Controls.Add(Me.Label62)
        Me.Panel_output2.Controls.Add(Me.Label60)
        Me.Panel_output2.Controls.Add(Me.RadioPrettyFiles)
        Me.Panel_output2.Controls.Add(Me.Label59)
        Me.Panel_output2.Controls.Add(Me.RadioNumFiles)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_output2, "outputopt_2.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_output2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output2.Location = New System.Drawing.Point(0, 24)
        Me.Panel_output2.Name = "Panel_output2"
        Me.ContextHelp.SetShowHelp(Me.Panel_output2, True)
        Me.Panel_output2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output2.TabIndex = 0
        '
        'Label62
        '
        Me.Label62.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label62.Location = New System.Drawing.Point(40, 120)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(328, 136)
        Me.Label62.TabIndex = 4
        Me.Label62.Text = "Note: It may happen that you exceed Windows 260 character path length limit. If you encounter this problem, switch to numeric file names."
        '
        'Label60
        '
        Me.Label60.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Label60.Location = New System.Drawing.Point(40, 96)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(328, 16)
        Me.Label60.TabIndex = 3
        Me.Label60.Text = "Example: frlrfMynamespaceMyclassClassMymethodTopic4.html"
        '
        'RadioPrettyFiles
        '
        Me.RadioPrettyFiles.Location = New System.Drawing.Point(8, 72)
        Me.RadioPrettyFiles.Name = "RadioPrettyFiles"
        Me.RadioPrettyFiles.Size = New System.Drawing.Size(208, 20)
        Me.RadioPrettyFiles.TabIndex = 2
        Me.RadioPrettyFiles.Text = "Pretty file names"
        '
        'Label59
        '
        Me.Label59.Location = New System.Drawing.Point(40, 40)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(272, 16)
        Me.Label59.TabIndex = 1
        Me.Label59.Text = "Example: topic_0000000000000005.html "
        '
        'RadioNumFiles
        '
        Me.RadioNumFiles.Location = New System.Drawing.Point(8, 16)
        Me.RadioNumFiles.Name = "RadioNumFiles"
        Me.RadioNumFiles.Size = New System.Drawing.Size(208, 20)
        Me.RadioNumFiles.TabIndex = 0
        Me.RadioNumFiles.Text = "Numeric file names"
        '
        'Panel_misc0
        '
        Me.Panel_misc0.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_misc0.Controls.Add(Me.RootNamespaceBox)
        Me.Panel_misc0.Controls.Add(Me.Label58)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_misc0, "miscellanousopt_0.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_misc0, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc0.Location = New System.Drawing.Point(0, 24)
        Me.Panel_misc0.Name = "Panel_misc0"
        Me.ContextHelp.SetShowHelp(Me.Panel_misc0, True)
        Me.Panel_misc0.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc0.TabIndex = 0
        '
        'RootNamespaceBox
        '
        Me.RootNamespaceBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.RootNamespaceBox.Location = New System.Drawing.Point(8, 20)
        Me.RootNamespaceBox.Multiline = True
        Me.RootNamespaceBox.Name = "RootNamespaceBox"
        Me.RootNamespaceBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RootNamespaceBox.Size = New System.Drawing.Size(380, 284)
        Me.RootNamespaceBox.TabIndex = 1
        Me.HoverTips.SetToolTip(Me.RootNamespaceBox, "Title page text")
        '
        'Label58
        '
        Me.Label58.Location = New System.Drawing.Point(8, 4)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(296, 16)
        Me.Label58.TabIndex = 0
        Me.Label58.Text = "Root namespace comment (VB only):"
        '
        'Panel_editor2
        '
        Me.Panel_editor2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_editor2.Controls.Add(Me.GroupBox18)
        Me.Panel_editor2.Controls.Add(Me.ModelessEditorRadio)
        Me.Panel_editor2.Controls.Add(Me.ModalEditorRadio)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_editor2, "comEditor_opt2.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_editor2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_editor2.Location = New System.Drawing.Point(0, 24)
        Me.Panel_editor2.Name = "Panel_editor2"
        Me.ContextHelp.SetShowHelp(Me.Panel_editor2, True)
        Me.Panel_editor2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_editor2.TabIndex = 0
        '
        'GroupBox18
        '
        Me.GroupBox18.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox18.Controls.Add(Me.AutoUpdateCheck)
        Me.GroupBox18.Controls.Add(Me.AutoApplyCheck)
        Me.GroupBox18.Location = New System.Drawing.Point(16, 72)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(368, 167)
        Me.GroupBox18.TabIndex = 2
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Modeless Tool  Window"
        '
        'AutoUpdateCheck
        '
        Me.AutoUpdateCheck.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.AutoUpdateCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AutoUpdateCheck.Location = New System.Drawing.Point(16, 85)
        Me.AutoUpdateCheck.Name = "AutoUpdateCheck"
        Me.AutoUpdateCheck.Size = New System.Drawing.Size(336, 73)
        Me.AutoUpdateCheck.TabIndex = 4
        Me.AutoUpdateCheck.Text = "Automatically update content of the comment editor as you go through your source code. You don't need to click on editor to see current comments. This may slow down the IDE."
        Me.AutoUpdateCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'AutoApplyCheck
        '
        Me.AutoApplyCheck.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.AutoApplyCheck.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.AutoApplyCheck.Location = New System.Drawing.Point(16, 27)
        Me.AutoApplyCheck.Name = "AutoApplyCheck"
        Me.AutoApplyCheck.Size = New System.Drawing.Size(336, 60)
        Me.AutoApplyCheck.TabIndex = 3
        Me.AutoApplyCheck.Text = "Automatically apply changes to comments when the editor looses focus or is closed. You don't have to press Apply button."
        Me.AutoApplyCheck.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'ModelessEditorRadio
        '
        Me.ModelessEditorRadio.Location = New System.Drawing.Point(16, 40)
        Me.ModelessEditorRadio.Name = "ModelessEditorRadio"
        Me.ModelessEditorRadio.Size = New System.Drawing.Size(312, 23)
        Me.ModelessEditorRadio.TabIndex = 1
        Me.ModelessEditorRadio.Text = "Show comment editor as modeless tool window"
        '
        'ModalEditorRadio
        '
        Me.ModalEditorRadio.Location = New System.Drawing.Point(16, 16)
        Me.ModalEditorRadio.Name = "ModalEditorRadio"
        Me.ModalEditorRadio.Size = New System.Drawing.Size(312, 22)
        Me.ModalEditorRadio.TabIndex = 0
        Me.ModalEditorRadio.Text = "Show comment editor as modal dialog"
        '
        'NavTree
        '
        Me.NavTree.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NavTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ContextHelp.SetHelpNavigator(Me.NavTree, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavTree.HideSelection = False
        Me.NavTree.Location = New System.Drawing.Point(0, 2)
        Me.NavTree.Name = "NavTree"
        TreeNode1.Name = ""
        TreeNode1.Text = "Member Types"
        TreeNode2.Name = ""
        TreeNode2.Text = "Files"
        TreeNode3.Name = ""
        TreeNode3.Text = "Regex Filters"
        TreeNode4.Name = ""
        TreeNode4.Text = "Conditional Compilation"
        TreeNode5.Name = ""
        TreeNode5.Text = "Code Members"
        TreeNode6.Name = ""
        TreeNode6.Text = "General"
        TreeNode7.Name = ""
        TreeNode7.Text = "Documentation Format"
        TreeNode8.Name = ""
        TreeNode8.Text = "Custom Topics"
        TreeNode9.Name = ""
        TreeNode9.Text = "Syntax & Source Code"
        TreeNode10.Name = ""
        TreeNode10.Text = "Platforms & Frameworks"
        TreeNode11.Name = ""
        TreeNode11.Text = "Enumerations"
        TreeNode12.Name = ""
        TreeNode12.Text = "Page Setup"
        TreeNode13.Name = ""
        TreeNode13.Text = "File Names"
        TreeNode14.Name = ""
        TreeNode14.Text = "Context Help"
        TreeNode15.Name = ""
        TreeNode15.Text = "Output"
        TreeNode16.Name = ""
        TreeNode16.Text = "Root Namespace"
        TreeNode17.Name = ""
        TreeNode17.Text = "Custom Variables"
        TreeNode18.Name = ""
        TreeNode18.Text = "Miscellanous"
        Me.NavTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode15, TreeNode18})
        Me.ContextHelp.SetShowHelp(Me.NavTree, True)
        Me.NavTree.Size = New System.Drawing.Size(170, 206)
        Me.NavTree.TabIndex = 0
        '
        'Panel_output3
        '
        Me.Panel_output3.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_output3.Controls.Add(Me.GroupBox22)
        Me.Panel_output3.Controls.Add(Me.PlatformsBox)
        Me.Panel_output3.Controls.Add(Me.Label71)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_output3, "outputopt_3.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_output3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output3.Location = New System.Drawing.Point(0, 24)
        Me.Panel_output3.Name = "Panel_output3"
        Me.ContextHelp.SetShowHelp(Me.Panel_output3, True)
        Me.Panel_output3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output3.TabIndex = 0
        '
        'GroupBox22
        '
        Me.GroupBox22.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.GroupBox22.Controls.Add(Me.NetForWindowsStoreAppsBox)
        Me.GroupBox22.Controls.Add(Me.Label20)
        Me.GroupBox22.Controls.Add(Me.PortableClassLibraryBox)
        Me.GroupBox22.Controls.Add(Me.Label19)
        Me.GroupBox22.Controls.Add(Me.NetFrameworkClientProfileBox)
        Me.GroupBox22.Controls.Add(Me.Label16)
        Me.GroupBox22.Controls.Add(Me.OtherFrameworksBox)
        Me.GroupBox22.Controls.Add(Me.Label15)
        Me.GroupBox22.Controls.Add(Me.XnaFrameworkBox)
        Me.GroupBox22.Controls.Add(Me.NetCframeworkBox)
        Me.GroupBox22.Controls.Add(Me.Label72)
        Me.GroupBox22.Controls.Add(Me.Label73)
        Me.GroupBox22.Controls.Add(Me.NetFrameworkBox)
        Me.GroupBox22.Controls.Add(Me.Label74)
        Me.GroupBox22.Location = New System.Drawing.Point(8, 80)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(380, 220)
        Me.GroupBox22.TabIndex = 2
        Me.GroupBox22.TabStop = False
        Me.GroupBox22.Text = "Version Information"
        '
        'NetForWindowsStoreAppsBox
        '
        Me.NetForWindowsStoreAppsBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NetForWindowsStoreAppsBox.Location = New System.Drawing.Point(170, 103)
        Me.NetForWindowsStoreAppsBox.Name = "NetForWindowsStoreAppsBox"
        Me.NetForWindowsStoreAppsBox.Size = New System.Drawing.Size(198, 20)
        Me.NetForWindowsStoreAppsBox.TabIndex = 12
        Me.HoverTips.SetToolTip(Me.NetForWindowsStoreAppsBox, "Specify supported framework version. Leave empty if none.")
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 106)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(152, 16)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = ".NET for Windows Store apps:"
        '
        'PortableClassLibraryBox
        '
        Me.PortableClassLibraryBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.PortableClassLibraryBox.Location = New System.Drawing.Point(170, 74)
        Me.PortableClassLibraryBox.Name = "PortableClassLibraryBox"
        Me.PortableClassLibraryBox.Size = New System.Drawing.Size(198, 20)
        Me.PortableClassLibraryBox.TabIndex = 10
        Me.HoverTips.SetToolTip(Me.PortableClassLibraryBox, "Specify supported framework version. Leave empty if none.")
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 77)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(152, 16)
        Me.Label19.TabIndex = 11
        Me.Label19.Text = "Portable Class Library:"
        '
        'NetFrameworkClientProfileBox
        '
        Me.NetFrameworkClientProfileBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NetFrameworkClientProfileBox.Location = New System.Drawing.Point(170, 45)
        Me.NetFrameworkClientProfileBox.Name = "NetFrameworkClientProfileBox"
        Me.NetFrameworkClientProfileBox.Size = New System.Drawing.Size(198, 20)
        Me.NetFrameworkClientProfileBox.TabIndex = 8
        Me.HoverTips.SetToolTip(Me.NetFrameworkClientProfileBox, "Specify supported framework version. Leave empty if none.")
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(152, 16)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = ".NET Framework Client Profile:"
        '
        'OtherFrameworksBox
        '
        Me.OtherFrameworksBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.OtherFrameworksBox.Location = New System.Drawing.Point(170, 190)
        Me.OtherFrameworksBox.Name = "OtherFrameworksBox"
        Me.OtherFrameworksBox.Size = New System.Drawing.Size(198, 20)
        Me.OtherFrameworksBox.TabIndex = 7
        Me.HoverTips.SetToolTip(Me.OtherFrameworksBox, "Specify other frameworks. Leave empty if none.")
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 193)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(152, 16)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Others:"
        '
        'XnaFrameworkBox
        '
        Me.XnaFrameworkBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.XnaFrameworkBox.Location = New System.Drawing.Point(170, 161)
        Me.XnaFrameworkBox.Name = "XnaFrameworkBox"
        Me.XnaFrameworkBox.Size = New System.Drawing.Size(198, 20)
        Me.XnaFrameworkBox.TabIndex = 3
        Me.HoverTips.SetToolTip(Me.XnaFrameworkBox, "Specify supported framework version. Leave empty if none.")
        '
        'NetCframeworkBox
        '
        Me.NetCframeworkBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NetCframeworkBox.Location = New System.Drawing.Point(170, 132)
        Me.NetCframeworkBox.Name = "NetCframeworkBox"
        Me.NetCframeworkBox.Size = New System.Drawing.Size(198, 20)
        Me.NetCframeworkBox.TabIndex = 2
        Me.HoverTips.SetToolTip(Me.NetCframeworkBox, "Specify supported framework version. Leave empty if none.")
        '
        'Label72
        '
        Me.Label72.Location = New System.Drawing.Point(8, 164)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(152, 16)
        Me.Label72.TabIndex = 0
        Me.Label72.Text = "XNA Framework:"
        '
        'Label73
        '
        Me.Label73.Location = New System.Drawing.Point(8, 135)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(152, 16)
        Me.Label73.TabIndex = 4
        Me.Label73.Text = ".NET Compact Framework:"
        '
        'NetFrameworkBox
        '
        Me.NetFrameworkBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.NetFrameworkBox.Location = New System.Drawing.Point(170, 16)
        Me.NetFrameworkBox.Name = "NetFrameworkBox"
        Me.NetFrameworkBox.Size = New System.Drawing.Size(198, 20)
        Me.NetFrameworkBox.TabIndex = 1
        Me.HoverTips.SetToolTip(Me.NetFrameworkBox, "Specify supported framework version. Leave empty if none.")
        '
        'Label74
        '
        Me.Label74.Location = New System.Drawing.Point(10, 19)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(152, 16)
        Me.Label74.TabIndex = 5
        Me.Label74.Text = ".NET Framework:"
        '
        'PlatformsBox
        '
        Me.PlatformsBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.PlatformsBox.Location = New System.Drawing.Point(8, 20)
        Me.PlatformsBox.Multiline = True
        Me.PlatformsBox.Name = "PlatformsBox"
        Me.PlatformsBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.PlatformsBox.Size = New System.Drawing.Size(380, 50)
        Me.PlatformsBox.TabIndex = 1
        Me.HoverTips.SetToolTip(Me.PlatformsBox, "Platforms text")
        '
        'Label71
        '
        Me.Label71.Location = New System.Drawing.Point(8, 4)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(296, 16)
        Me.Label71.TabIndex = 0
        Me.Label71.Text = "Platforms shown in documentation:"
        '
        'Panel_output1
        '
        Me.Panel_output1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_output1.Controls.Add(Me.CheckBoxEmptyOutputFolder)
        Me.Panel_output1.Controls.Add(Me.HelpTitleBox)
        Me.Panel_output1.Controls.Add(Me.Label5)
        Me.Panel_output1.Controls.Add(Me.BrowseExtFilesBtn)
        Me.Panel_output1.Controls.Add(Me.ExtFilesFoldertBox)
        Me.Panel_output1.Controls.Add(Me.Label57)
        Me.Panel_output1.Controls.Add(Me.BrowseOutputBtn)
        Me.Panel_output1.Controls.Add(Me.OutputFolderBox)
        Me.Panel_output1.Controls.Add(Me.Label3)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_output1, "outputopt.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_output1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output1.Location = New System.Drawing.Point(0, 24)
        Me.Panel_output1.Name = "Panel_output1"
        Me.ContextHelp.SetShowHelp(Me.Panel_output1, True)
        Me.Panel_output1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output1.TabIndex = 0
        '
        'CheckBoxEmptyOutputFolder
        '
        Me.CheckBoxEmptyOutputFolder.Location = New System.Drawing.Point(8, 96)
        Me.CheckBoxEmptyOutputFolder.Name = "CheckBoxEmptyOutputFolder"
        Me.CheckBoxEmptyOutputFolder.Size = New System.Drawing.Size(320, 24)
        Me.CheckBoxEmptyOutputFolder.TabIndex = 8
        Me.CheckBoxEmptyOutputFolder.Text = "Delete all files in the output folder before compilation"
        Me.HoverTips.SetToolTip(Me.CheckBoxEmptyOutputFolder, "Automatically empty the output folder before each compilation.")
        '
        'HelpTitleBox
        '
        Me.HelpTitleBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.HelpTitleBox.Location = New System.Drawing.Point(8, 24)
        Me.HelpTitleBox.Name = "HelpTitleBox"
        Me.HelpTitleBox.Size = New System.Drawing.Size(312, 20)
        Me.HelpTitleBox.TabIndex = 0
        Me.HoverTips.SetToolTip(Me.HelpTitleBox, "Title used as root node in TOC and in topic headers")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(224, 20)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Documentation Title:"
        '
        'BrowseExtFilesBtn
        '
        Me.BrowseExtFilesBtn.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BrowseExtFilesBtn.Location = New System.Drawing.Point(320, 152)
        Me.BrowseExtFilesBtn.Name = "BrowseExtFilesBtn"
        Me.BrowseExtFilesBtn.Size = New System.Drawing.Size(68, 24)
        Me.BrowseExtFilesBtn.TabIndex = 5
        Me.BrowseExtFilesBtn.Text = "Browse..."
        Me.HoverTips.SetToolTip(Me.BrowseExtFilesBtn, "Folder browser")
        '
        'ExtFilesFoldertBox
        '
        Me.ExtFilesFoldertBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.ExtFilesFoldertBox.Location = New System.Drawing.Point(8, 152)
        Me.ExtFilesFoldertBox.Name = "ExtFilesFoldertBox"
        Me.ExtFilesFoldertBox.Size = New System.Drawing.Size(312, 20)
        Me.ExtFilesFoldertBox.TabIndex = 4
        Me.HoverTips.SetToolTip(Me.ExtFilesFoldertBox, "The folder where your external files are located - pictures, CSS and others")
        '
        'Label57
        '
        Me.Label57.Location = New System.Drawing.Point(8, 136)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(224, 20)
        Me.Label57.TabIndex = 6
        Me.Label57.Text = "External Files Folder:"
        '
        'BrowseOutputBtn
        '
        Me.BrowseOutputBtn.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.BrowseOutputBtn.Location = New System.Drawing.Point(320, 72)
        Me.BrowseOutputBtn.Name = "BrowseOutputBtn"
        Me.BrowseOutputBtn.Size = New System.Drawing.Size(68, 24)
        Me.BrowseOutputBtn.TabIndex = 3
        Me.BrowseOutputBtn.Text = "Browse..."
        Me.HoverTips.SetToolTip(Me.BrowseOutputBtn, "Folder browser")
        '
        'OutputFolderBox
        '
        Me.OutputFolderBox.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.OutputFolderBox.Location = New System.Drawing.Point(8, 72)
        Me.OutputFolderBox.Name = "OutputFolderBox"
        Me.OutputFolderBox.Size = New System.Drawing.Size(312, 20)
        Me.OutputFolderBox.TabIndex = 1
        Me.HoverTips.SetToolTip(Me.OutputFolderBox, "The folder where the documentation will be generated")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(224, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Output Folder:"
        '
        'Panel_compile2
        '
        Me.Panel_compile2.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.Panel_compile2.Controls.Add(Me.FilesStatisticsLabel)
        Me.Panel_compile2.Controls.Add(Me.FilesTree)
        Me.Panel_compile2.Controls.Add(Me.DeselctAllBtn)
        Me.Panel_compile2.Controls.Add(Me.SelectAllBtn)
        Me.Panel_compile2.Controls.Add(Me.PrjNameLabel)
        Me.ContextHelp.SetHelpKeyword(Me.Panel_compile2, "compileopt_2.htm")
        Me.ContextHelp.SetHelpNavigator(Me.Panel_compile2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile2.Location = New System.Drawing.Point(0, 24)
        Me.Panel_compile2.Name = "Panel_compile2"
        Me.ContextHelp.SetShowHelp(Me.Panel_compile2, True)
        Me.Panel_compile2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile2.TabIndex = 0
        '
        'FilesStatisticsLabel
        '
        Me.FilesStatisticsLabel.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.FilesStatisticsLabel.Location = New System.Drawing.Point(16, 272)
        Me.FilesStatisticsLabel.Name = "FilesStatisticsLabel"
        Me.FilesStatisticsLabel.Size = New System.Drawing.Size(364, 16)
        Me.FilesStatisticsLabel.TabIndex = 4
        Me.FilesStatisticsLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FilesTree
        '
        Me.FilesTree.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.FilesTree.CheckBoxes = True
        Me.FilesTree.ImageIndex = 2
        Me.FilesTree.ImageList = Me.FileIconList
        Me.FilesTree.Location = New System.Drawing.Point(16, 24)
        Me.FilesTree.Name = "FilesTree"
        Me.FilesTree.SelectedImageIndex = 2
        Me.FilesTree.Size = New System.Drawing.Size(364, 248)
        Me.FilesTree.TabIndex = 3
        '
        'FileIconList
        '
        Me.FileIconList.ImageStream = CType(resources.GetObject("FileIconsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.FileIconList.TransparentColor = System.Drawing.Color.Transparent
        Me.FileIconList.Images.SetKeyName(0, "")
        Me.FileIconList.Images.SetKeyName(1, "")
        Me.FileIconList.Images.SetKeyName(2, "")
        Me.FileIconList.Images.SetKeyName(3, "")
        Me.FileIconList.Images.SetKeyName(4, "")
        Me.FileIconList.Images.SetKeyName(5, "")
        Me.FileIconList.Images.SetKeyName(6, "")
        Me.FileIconList.Images.SetKeyName(7, "")
        Me.FileIconList.Images.SetKeyName(8, "")
        Me.FileIconList.Images.SetKeyName(9, "")
        Me.FileIconList.Images.SetKeyName(10, "")
        Me.FileIconList.Images.SetKeyName(11, "")
        Me.FileIconList.Images.SetKeyName(12, "")
        Me.FileIconList.Images.SetKeyName(13, "")
        '
        'DeselctAllBtn
        '
        Me.DeselctAllBtn.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.DeselctAllBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DeselctAllBtn.Location = New System.Drawing.Point(268, 292)
        Me.DeselctAllBtn.Name = "DeselctAllBtn"
        Me.DeselctAllBtn.Size = New System.Drawing.Size(112, 24)
        Me.DeselctAllBtn.TabIndex = 1
        Me.DeselctAllBtn.Text = "Deselect All"
        '
        'SelectAllBtn
        '
        Me.SelectAllBtn.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.SelectAllBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SelectAllBtn.Location = New System.Drawing.Point(148, 292)
        Me.SelectAllBtn.Name = "SelectAllBtn"
        Me.SelectAllBtn.Size = New System.Drawing.Size(112, 24)
        Me.SelectAllBtn.TabIndex = 0
        Me.SelectAllBtn.Text = "Select All"
        '
        'PrjNameLabel
        '
        Me.PrjNameLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.PrjNameLabel.Location = New System.Drawing.Point(16, 8)
        Me.PrjNameLabel.Name = "PrjNameLabel"
        Me.PrjNameLabel.Size = New System.Drawing.Size(352, 16)
        Me.PrjNameLabel.TabIndex = 2
        Me.PrjNameLabel.Text = "No project opened"
        '
        'PrefsTree
        '
        Me.PrefsTree.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.PrefsTree.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ContextHelp.SetHelpNavigator(Me.PrefsTree, System.Windows.Forms.HelpNavigator.Topic)
        Me.PrefsTree.HideSelection = False
        Me.PrefsTree.Location = New System.Drawing.Point(0, 2)
        Me.PrefsTree.Name = "PrefsTree"
        TreeNode19.Name = ""
        TreeNode19.Text = "General"
        TreeNode20.Name = ""
        TreeNode20.Text = "User-defined Tags"
        TreeNode21.Name = ""
        TreeNode21.Text = "Comments"
        TreeNode22.Name = ""
        TreeNode22.Text = "Methods"
        TreeNode23.Name = ""
        TreeNode23.Text = "Constructors"
        TreeNode24.Name = ""
        TreeNode24.Text = "Properties"
        TreeNode25.Name = ""
        TreeNode25.Text = "Events"
        TreeNode26.Name = ""
        TreeNode26.Text = "Classes"
        TreeNode27.Name = ""
        TreeNode27.Text = "Interfaces"
        TreeNode28.Name = ""
        TreeNode28.Text = "Structures"
        TreeNode29.Name = ""
        TreeNode29.Text = "Fields & Constants"
        TreeNode30.Name = ""
        TreeNode30.Text = "Parameters"
        TreeNode31.Name = ""
        TreeNode31.Text = "Comment Templates"
        TreeNode32.Name = ""
        TreeNode32.Text = "Editor Window"
        TreeNode33.Name = ""
        TreeNode33.Text = "Others"
        TreeNode34.Name = ""
        TreeNode34.Text = "Comment Editor"
        TreeNode35.Name = ""
        TreeNode35.Text = "Environment"
        TreeNode36.Name = ""
        TreeNode36.Text = "Updates"
        TreeNode37.Name = ""
        TreeNode37.Text = "Miscellanous"
        Me.PrefsTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode21, TreeNode31, TreeNode34, TreeNode37})
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
    End Sub
End Class
