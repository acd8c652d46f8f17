Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' The editing commands on the member at the caret, run through the add-in's dispatcher on a copy
''' of the sample solution opened in the Visual Studio stand-in, and the rules they rest on.
''' </summary>
Public Class EditingTests

    Private Shared ReadOnly Samples As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "Samples"))

    ''' <summary>
    ''' Copies the samples, without the doc comments of the files whose name matches strip, stores
    ''' the default preferences changed by adjust, starts the stand-in with the add-in and opens the
    ''' file with the caret on the first line that contains lineText.
    ''' </summary>
    Private Shared Function Open(ByVal file As String, ByVal lineText As String, Optional ByVal strip As String = "^$", _
                                 Optional ByVal adjust As Action(Of Preferences) = Nothing) As EnvDTE.DTE
        Dim work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For Each sample As String In Directory.GetFiles(Samples, "*", SearchOption.AllDirectories)
            Dim target As String = Path.Combine(work, sample.Substring(Samples.Length + 1))
            Dim text As String = IO.File.ReadAllText(sample)
            If Regex.IsMatch(Path.GetFileName(sample), strip) Then text = Regex.Replace(text, "^ *(///|''').*\n", "", RegexOptions.Multiline)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.WriteAllText(target, text)
        Next
        Dim prefs As New Preferences()
        prefs.SetDefaultValues()
        If adjust IsNot Nothing Then adjust(prefs)
        ' The add-in reads the preferences when the IDE starts it.
        Dim dte As EnvDTE.DTE = CType(CreateObject("VisualStudio.DTE"), EnvDTE.DTE)
        ProfileSettings.SavePreferences(dte, prefs)
        dte.Quit()
        dte = CType(CreateObject("VisualStudio.DTE"), EnvDTE.DTE)
        dte.Solution.Open(Path.Combine(work, "Sample.sln"))
        MoveCaret(dte, file, lineText)
        Return dte
    End Function

    ''' <summary>Opens a file of the copy unless it is the active one, and puts the caret on the line.</summary>
    Private Shared Sub MoveCaret(ByVal dte As EnvDTE.DTE, ByVal file As String, ByVal lineText As String)
        Dim fullName As String = Path.Combine(Path.GetDirectoryName(dte.Solution.FullName), file)
        If dte.ActiveDocument Is Nothing OrElse dte.ActiveDocument.FullName <> fullName Then dte.OpenFile(EnvDTE.Constants.vsViewKindTextView, fullName)
        Dim line As Integer = Array.FindIndex(IO.File.ReadAllLines(fullName), Function(l) l.Contains(lineText)) + 1
        Caret(dte).GotoLine(line)
    End Sub

    Private Shared Function Caret(ByVal dte As EnvDTE.DTE) As EnvDTE.TextSelection
        Return CType(dte.ActiveDocument.Selection, EnvDTE.TextSelection)
    End Function

    ''' <summary>The line of the caret with a "|" where the caret is.</summary>
    Private Shared Function CaretLine(ByVal dte As EnvDTE.DTE) As String
        Dim point As EnvDTE.EditPoint = Caret(dte).ActivePoint.CreateEditPoint()
        Dim line As String = point.GetLines(point.Line, point.Line + 1)
        Return line.Insert(point.LineCharOffset - 1, "|").Trim()
    End Function

    ''' <summary>Saves the active document, quits the stand-in and returns the saved text.</summary>
    Private Shared Function SaveAndQuit(ByVal dte As EnvDTE.DTE) As String
        Dim fullName As String = dte.ActiveDocument.FullName
        dte.ActiveDocument.Save()
        dte.Quit()
        Return IO.File.ReadAllText(fullName).Replace(vbCrLf, vbLf)
    End Function

    Private Shared Function Find(ByVal parent As Control, ByVal name As String) As Control
        Return parent.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' Runs the dialog's test once the dialog is shown, from a timer of the loop that shows it, and
    ''' closes the dialog whatever the test does, so no test waits on a window.
    ''' </summary>
    Private Shared Sub WhenShown(Of T As Form)(ByVal test As Action(Of T))
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   Try
                                       test(dialog)
                                   Finally
                                       dialog.Close()
                                   End Try
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The comment editor of the tool window that ShowCommentEditor showed.</summary>
    Private Shared Function ToolWindowEditor(ByVal dte As EnvDTE.DTE) As Zalnolor.CommentEditor.CommentEditorCtl
        Return dte.Windows.Cast(Of EnvDTE.Window)().Select(Function(w) TryCast(w.Object, Zalnolor.CommentEditor.CommentEditorCtl)).First(Function(c) c IsNot Nothing)
    End Function

#Region " The commands "

    <Fact>
    Public Sub AddXmlCommentInsertsTheTemplateAboveTheMemberAndPlacesTheCaret()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Circle.vb", "m_radius = radius", "Circle")
        VSdocmanDispatcher.GetDispatcher(dte).AddXmlComment()
        Assert.Equal("''' Initializes a new instance of the Circle class.|", CaretLine(dte))
        Assert.Contains("        Public Event Resized As ShapeChangedHandler" & vbLf & vbLf & _
                        "        ''' <summary>" & vbLf & _
                        "        ''' Initializes a new instance of the Circle class." & vbLf & _
                        "        ''' </summary>" & vbLf & _
                        "        ''' <param name=""radius""></param>" & vbLf & _
                        "        Public Sub New(", SaveAndQuit(dte))

        dte = Open("CsLib/Counter.cs", "public int Value", "Counter")
        VSdocmanDispatcher.GetDispatcher(dte).AddXmlComment()
        Assert.Equal("/// <summary>|</summary>", CaretLine(dte))
        Assert.Contains(vbLf & "        /// <summary></summary>" & vbLf & _
                        "        /// <value></value>" & vbLf & _
                        "        public int Value", SaveAndQuit(dte))
    End Sub

    <Fact>
    Public Sub AddDescriptionAttributeTurnsTheSummaryIntoAnAttribute()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Circle.vb", "Public Function Area")
        VSdocmanDispatcher.GetDispatcher(dte).AddDescriptionAttribute()
        Assert.Contains("        ''' </summary>" & vbLf & _
                        "        <System.ComponentModel.Description(""The area of the circle."")> _" & vbLf & _
                        "        Public Function Area", SaveAndQuit(dte))

        ' A summary on two lines makes an attribute on one.
        dte = Open("CsLib/Counter.cs", "public int Increment")
        Dim point As EnvDTE.EditPoint = Caret(dte).ActivePoint.CreateEditPoint()
        Dim memberLine As Integer = point.Line
        point.StartOfDocument()
        point.FindPattern(" to the count.")
        point.Insert(" ""up\down""" & vbCrLf & "        ///")
        Caret(dte).GotoLine(memberLine + 1)
        dte.ExecuteCommand("Zalnolor.VSdocman.Connect.AddDescriptionAttribute")
        ' A quote and a backslash are escaped as C# escapes them.
        Assert.Contains("        /// to the count." & vbLf & _
                        "        /// </summary>" & vbLf & _
                        "        /// <returns>The new count.</returns>" & vbLf & _
                        "        [System.ComponentModel.Description(""Adds one \""up\\down\"" to the count."")]" & vbLf & _
                        "        public int Increment()", SaveAndQuit(dte))
    End Sub

    <Fact>
    Public Sub ModalCommentEditorShowsTheCommentAndWritesTheEditBack()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Circle.vb", "Public Sub New", adjust:=Sub(p) p.useModalEditor = True)
        Dim shown As String = Nothing
        WhenShown(Of CommentEditorDlg)(Sub(dialog)
                                           shown = Find(dialog, "SummaryBox").Text
                                           Find(dialog, "SummaryBox").Text = "Makes a circle."
                                           CType(Find(dialog, "OKBtn"), Button).PerformClick()
                                       End Sub)
        VSdocmanDispatcher.GetDispatcher(dte).ShowCommentEditor()
        Assert.Equal("Creates a circle.", shown)
        Dim saved As String = SaveAndQuit(dte)
        Assert.Contains("        ''' <summary>" & vbLf & "        ''' Makes a circle." & vbLf & "        ''' </summary>" & vbLf & _
                        "        ''' <param name=""radius"">The radius of the circle.</param>" & vbLf & "        Public Sub New", saved)
        Assert.DoesNotContain("Creates a circle.", saved)
    End Sub

    <Fact>
    Public Sub ToolWindowCommentEditorAppliesTheEditAndFollowsTheCaret()
        Dim dte As EnvDTE.DTE = Open("CsLib/Counter.cs", "public int Increment", adjust:=Sub(p) p.nonModalEditorAutoUpdate = True)
        VSdocmanDispatcher.GetDispatcher(dte).ShowCommentEditor()
        Dim editor As Zalnolor.CommentEditor.CommentEditorCtl = ToolWindowEditor(dte)
        Dim summary As Control = Find(editor, "SummaryBox")
        Assert.Equal("Adds one to the count.", summary.Text)
        summary.Text = "Counts one more."

        ' The user moves the caret to another member and goes back to the code window, which
        ' applies the edit as the editor's window loses the focus.
        MoveCaret(dte, "CsLib/Counter.cs", "public Direction Direction")
        dte.ActiveDocument.Activate()
        Application.DoEvents()
        Assert.Equal("Which way the count goes.", summary.Text)
        ' The command run again on another member shows that member's comment.
        MoveCaret(dte, "CsLib/Counter.cs", "public int Value")
        VSdocmanDispatcher.GetDispatcher(dte).ShowCommentEditor()
        Assert.Equal("The count so far.", summary.Text)
        Assert.Contains("        /// <summary>" & vbLf & "        /// Counts one more." & vbLf & "        /// </summary>" & vbLf & _
                        "        /// <returns>" & vbLf & "        /// The new count." & vbLf & "        /// </returns>" & vbLf & _
                        "        public int Increment()", SaveAndQuit(dte))
    End Sub

    ''' <summary>
    ''' The picker and the links dialog are driven from the comment editor's buttons. Xvfb has no
    ''' window manager to activate the picker, so the test raises its activation, on which it builds
    ''' its tree.
    ''' </summary>
    <Fact>
    Public Sub ReferencePickerAndSeeAlsoLinksLandInTheComment()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Circle.vb", "Public Function Area")
        VSdocmanDispatcher.GetDispatcher(dte).ShowCommentEditor()
        Dim editor As Zalnolor.CommentEditor.CommentEditorCtl = ToolWindowEditor(dte)
        Dim buttons As ToolStripItemCollection = editor.Controls.OfType(Of ToolStrip)().First().Items
        Dim summary As TextBox = CType(Find(editor, "SummaryBox"), TextBox)
        summary.Select(summary.TextLength, 0)
        Dim roots As String() = Nothing
        WhenShown(Of ReferenceSelectDlg)(Sub(dialog)
                                             ' A reference that names no type in the tree selects none of its nodes; the
                                             ' focused tree may mark its first root.
                                             dialog.Selected = "T:Sample.VbLib.Shapes.Missing"
                                             GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, {EventArgs.Empty})
                                             Dim tree As TreeView = CType(Find(dialog, "TreeView1"), TreeView)
                                             Assert.Null(tree.SelectedNode?.Parent)
                                             ' The search box spans the dialog, so a click reaches it.
                                             Assert.True(dialog.TextBoxFilter.TextBox.Width > 200)
                                             roots = tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                                             Assert.Contains("Circle", tree.Nodes(0).Nodes(0).Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                             Assert.Contains("VbLib Reference", tree.Nodes(2).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                             ' A referenced type expanded before a search and again after it is cleared still lists its members.
                                             Dim stringNode As Func(Of TreeNode) = Function() tree.Nodes(1).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "System").Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "String")
                                             stringNode().Expand()
                                             dialog.TextBoxFilter.Text = "Circle"
                                             dialog.ButtonSearch.PerformClick()
                                             dialog.ButtonClearSearch.PerformClick()
                                             stringNode().Expand()
                                             Assert.Contains("Substring", stringNode().Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                                             tree.SelectedNode = stringNode()
                                             CType(Find(dialog, "cmdOK"), Button).PerformClick()
                                         End Sub)
        buttons(2).PerformClick()
        Assert.Equal({"<Current Project>", "Referenced Assemblies", "Custom Topics"}, roots)
        ' A relative path typed for a file relative to the output folder is kept.
        WhenShown(Of ReferenceSelectDlg)(Sub(dialog)
                                             dialog.RadioButton2.Checked = True
                                             dialog.AbsolutePathCheck.Checked = False
                                             dialog.FileText.Text = "img\a.htm"
                                             CType(Find(dialog, "cmdOK"), Button).PerformClick()
                                         End Sub)
        buttons(2).PerformClick()

        Dim links As String() = Nothing
        WhenShown(Of InterestLinks)(Sub(dialog)
                                        Dim list As CheckedListBox = CType(Find(dialog, "List1"), CheckedListBox)
                                        links = list.Items.Cast(Of Object)().Select(Function(i) list.GetItemText(i)).ToArray()
                                        CType(Find(dialog, "OkButton"), Button).PerformClick()
                                    End Sub)
        buttons(3).PerformClick()
        Assert.Equal({"Area [implemented]"}, links)
        editor.Apply(False)
        ' The links dialog's picks are written by their full ids, with the "T:" it gives them.
        Assert.Contains("        ''' The area of the circle.<see cref=""T:System.String""/><see href=""img\a.htm""/>" & vbLf & _
                        "        ''' </summary>" & vbLf & _
                        "        ''' <seealso cref=""T:Sample.VbLib.Shapes.IShape.Area"">IShape.Area</seealso>", SaveAndQuit(dte))
    End Sub

#End Region

#Region " The rules they rest on "

    <Fact>
    Public Sub MemberAtTheCaretIsFoundForEachElementKind()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Geometry.vb", "Namespace")
        Dim expected As New List(Of String()) From {
            New String() {"VbLib/Shapes/Geometry.vb", "Public Enum ShapeKind", "ShapeKind"},
            New String() {"VbLib/Shapes/Geometry.vb", "Angular = 2", "Angular"},
            New String() {"VbLib/Shapes/Geometry.vb", "The kind of the shape.", "Kind"},
            New String() {"VbLib/Shapes/Geometry.vb", "Function Area", "Area"},
            New String() {"VbLib/Shapes/Geometry.vb", "Public Y As Double", "Y"},
            New String() {"VbLib/Shapes/Geometry.vb", "Public Delegate Sub", "ShapeChangedHandler"},
            New String() {"VbLib/Shapes/Geometry.vb", "Public Module Geometry", "Geometry"},
            New String() {"VbLib/Shapes/Geometry.vb", "Public Const HalfTurn", "HalfTurn"},
            New String() {"VbLib/Shapes/Geometry.vb", "Return Math.Sqrt", "Distance"},
            New String() {"VbLib/Shapes/Geometry.vb", "Declare Function", "GetTickCount"},
            New String() {"VbLib/Shapes/Circle.vb", "Public Event Resized", "Resized"},
            New String() {"VbLib/Shapes/Circle.vb", "<Serializable()>", "Circle"},
            New String() {"CsLib/Range.cs", "public struct Range", "Range"},
            New String() {"CsLib/Range.cs", "get { return Start + index; }", "Item"},
            New String() {"CsLib/Range.cs", "operator +", "Addition"},
            New String() {"CsLib/Counter.cs", "public event", "Changed"}}
        Dim found As New List(Of String)
        For Each entry As String() In expected
            MoveCaret(dte, entry(0), entry(1))
            Dim member As CodeMember2 = CodeMember2.FindMemberAtPoint(Caret(dte).ActivePoint.CreateEditPoint())
            found.Add(If(member Is Nothing, "(none)", member.Name))
        Next
        dte.Quit()
        Assert.Equal(expected.Select(Function(e) e(2)), found)
    End Sub

    ''' <summary>
    ''' The first rule whose conditions hold gives the comment; an inherited comment comes first.
    ''' </summary>
    <Fact>
    Public Sub CommentTemplatesFollowTheirRulesConditionsAndInheritance()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Geometry.vb", "Public Function Distance", "\.vb$", _
            Sub(p)
                Dim rule As New MethodCommentTemplate()
                rule.CommentTemplate = "<summary>Measures $CURSOR$</summary>"
                rule.NameCondition.Pattern = ".*\.Distance"
                ' An alternation must match the whole name too, so Area is not taken for Are.
                Dim alternation As New MethodCommentTemplate()
                alternation.CommentTemplate = "<summary>Partial $CURSOR$</summary>"
                alternation.NameCondition.Pattern = ".*\.Are|.*\.Volume"
                Dim rules As CommentRuleList = p.methodAutoCommentSettings.Rules
                p.methodAutoCommentSettings.Rules = New CommentRuleList()
                p.methodAutoCommentSettings.Rules.Add(alternation)
                p.methodAutoCommentSettings.Rules.Add(rule)
                For Each other As CommentRule In rules
                    p.methodAutoCommentSettings.Rules.Add(other)
                Next
            End Sub)
        Dim dispatcher As VSdocmanDispatcher = VSdocmanDispatcher.GetDispatcher(dte)
        dispatcher.AddXmlComment()
        Assert.Equal("''' <summary>Measures |</summary>", CaretLine(dte))
        MoveCaret(dte, "VbLib/Shapes/Circle.vb", "Public Function Area")
        dispatcher.AddXmlComment()
        ' Another name: the default rule.
        Assert.Contains("        ''' <summary></summary>" & vbLf & "        ''' <returns></returns>" & vbLf & _
                        "        Public Function Area", SaveAndQuit(dte))

        ' Counter.Increment implements ICounter.Increment, whose comment comes before any rule.
        dte = Open("CsLib/Counter.cs", "public int Increment", "Counter")
        dte.ExecuteCommand("Zalnolor.VSdocman.Connect.AddXmlComment")
        Assert.Contains("        /// <summary>" & vbLf & "        /// Adds one to the count." & vbLf & "        /// </summary>" & vbLf & _
                        "        /// <returns>The new count.</returns>" & vbLf & "        public int Increment()", SaveAndQuit(dte))
    End Sub

    ''' <summary>
    ''' A VB attribute list takes the attribute in; where the attribute is there nothing is added.
    ''' </summary>
    <Fact>
    Public Sub DescriptionAttributeJoinsTheAttributeListAndIsAddedOnce()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Circle.vb", "Public Class Circle")
        Dim dispatcher As VSdocmanDispatcher = VSdocmanDispatcher.GetDispatcher(dte)
        dispatcher.AddDescriptionAttribute()
        dispatcher.AddDescriptionAttribute()
        Assert.Contains("    <Serializable(), _" & vbLf & _
                        "    System.ComponentModel.Description(""A circle of a given radius."")> _" & vbLf & _
                        "    Public Class Circle", SaveAndQuit(dte))

        dte = Open("CsLib/Range.cs", "public struct Range")
        dispatcher = VSdocmanDispatcher.GetDispatcher(dte)
        dispatcher.AddDescriptionAttribute()
        dispatcher.AddDescriptionAttribute()
        Dim saved As String = SaveAndQuit(dte)
        Assert.Contains("    /// </summary>" & vbLf & _
                        "    [System.ComponentModel.Description(""A range of whole numbers."")]" & vbLf & _
                        "    [Serializable]" & vbLf & _
                        "    public struct Range", saved)
        Assert.Single(Regex.Matches(saved, "Description\("))
    End Sub

    ''' <summary>
    ''' The reader splits a comment into the editor's sections; the writer replaces the comment and,
    ''' with end-of-line markers on, keeps the line ends of a section.
    ''' </summary>
    <Fact>
    Public Sub ExistingCommentIsReadAndReplacedWithItsLineEnds()
        Dim dte As EnvDTE.DTE = Open("VbLib/Shapes/Geometry.vb", "Public Function Distance")
        Dim prefs As Preferences = ProfileSettings.LoadPreferences(dte)
        prefs.autoInsertEol = 1
        Dim profile As New ProjectProfile()
        Dim read As Func(Of CommentReader) = Function()
                                                 Dim reader As New CommentReader(dte, profile, prefs)
                                                 reader.ReadInfo()
                                                 Return reader
                                             End Function
        Dim first As CommentReader = read()
        Dim info As Zalnolor.CommentEditor.MemberInfo = first.MemberInfo
        Assert.Equal("The distance between two points.", info.Summary)
        Assert.Equal({"a:The first point.", "b:The second point."}, info.Params.Cast(Of Zalnolor.CommentEditor.ListMemberItem)().Select(Function(i) i.Name & ":" & i.Label))
        Assert.Equal("The distance.", info.Returns)

        info.Summary = "The distance" & vbCrLf & "in a straight line."
        Dim writer As New SourceCodeMemberWriter(first.GetCurrentMember(), profile, prefs)
        writer.MemberInfo = info
        writer.WriteInfo()
        Assert.Equal("The distance" & vbCrLf & "in a straight line.", read().MemberInfo.Summary)
        Dim saved As String = SaveAndQuit(dte)
        Assert.Contains("        ''' <summary>" & vbLf & "        ''' The distance$EOL$" & vbLf & "        ''' in a straight line." & vbLf & _
                        "        ''' </summary>" & vbLf & "        ''' <param name=""a"">The first point.</param>", saved)
        Assert.DoesNotContain("between", saved)
    End Sub

#End Region

End Class
