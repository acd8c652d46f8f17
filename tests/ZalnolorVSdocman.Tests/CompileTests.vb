Imports System.IO
Imports System.Text.RegularExpressions
Imports Zalnolor.VSdocman.Settings

' The add-in runs on one thread inside its host, and its shared state (the log, the progress
' dialog, the topic index) is built for that: its tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The documentation compile as the add-in runs it, on a copy of the sample solution opened in the
''' Visual Studio stand-in, and the settings it rests on.
''' </summary>
Public Class CompileTests

    ''' <summary>
    ''' Four levels up from the test binaries lies the Samples folder; GetFullPath makes it
    ''' absolute, which the Substring in OpenSample relies on.
    ''' </summary>
    Private Shared ReadOnly Samples As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "Samples"))

    ''' <summary>
    ''' Copies the samples into a new folder, adds the extra VB files to VbLib and opens the
    ''' solution in the stand-in.
    ''' </summary>
    Friend Shared Function OpenSample(ParamArray extraVbFiles As String()) As EnvDTE.DTE
        ' Extra files are named by their index, Extra0.vb, Extra1.vb and so on, so several texts
        ' never share a file.
        Return OpenSample(extraVbFiles.Select(Function(text, i) New KeyValuePair(Of String, String)("Extra" & i & ".vb", text)).ToArray())
    End Function

    ''' <summary>
    ''' Opens the samples with extra VbLib files, given by their paths in the project.
    ''' </summary>
    Friend Shared Function OpenSample(ByVal extraVbFiles As KeyValuePair(Of String, String)()) As EnvDTE.DTE
        ' A fresh random folder for each call, so every test compiles its own copy and edits such
        ' as the one to Counter.cs change only that copy.
        Dim work As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For Each file As String In Directory.GetFiles(Samples, "*", SearchOption.AllDirectories)
            ' The relative path comes from cutting the Samples path and one separator off the
            ' front, e.g. Samples/VbLib/x.vb becomes VbLib/x.vb under work.
            Dim target As String = Path.Combine(work, file.Substring(Samples.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.Copy(file, target)
        Next
        Dim vbproj As String = Path.Combine(work, "VbLib", "VbLib.vbproj")
        For Each extra As KeyValuePair(Of String, String) In extraVbFiles
            ' Backslashes in the key become slashes only for the file on disk: "A\Item.vb" is
            ' written to VbLib/A/Item.vb but goes into the project file as "A\Item.vb".
            Dim target As String = Path.Combine(work, "VbLib", extra.Key.Replace("\", "/"))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            IO.File.WriteAllText(target, extra.Value)
            ' The project file is read and rewritten once for each extra file, so the entries
            ' added for earlier files stay in it.
            IO.File.WriteAllText(vbproj, IO.File.ReadAllText(vbproj).Replace("<Compile Include=", "<Compile Include=""" & extra.Key & """ /><Compile Include="))
        Next
        Dim dte As EnvDTE.DTE = CType(CreateObject("VisualStudio.DTE"), EnvDTE.DTE)
        ' The solution is opened before returning, so callers can look up its projects at once.
        dte.Solution.Open(Path.Combine(work, "Sample.sln"))
        Return dte
    End Function

    Friend Shared Function FindProject(ByVal dte As EnvDTE.DTE, ByVal name As String) As EnvDTE.Project
        ' First throws when no project has the given name, so a misspelt name fails the test right
        ' here.
        Return DteProjectHelper.GetAllProjects(dte).Cast(Of EnvDTE.Project)().First(Function(p) p.Name = name)
    End Function

    ''' <summary>
    ''' Compiles the project with its default profile, changed by adjust, and returns the pages by
    ''' their titles.
    ''' </summary>
    Private Shared Function Compile(ByVal dte As EnvDTE.DTE, ByVal projectName As String, ByVal adjust As Action(Of ProjectProfile)) As Dictionary(Of String, String)
        Dim project As EnvDTE.Project = FindProject(dte, projectName)
        Dim profile As New ProjectProfile()
        ' The profile named "default" is loaded from the project's settings; emptyOutputFolder is
        ' set after loading, so pages from an earlier compile of the same project never mix with
        ' the new ones; adjust runs last, so it can override both.
        ProjectSettings2.LoadProfileForProject(project, "default", profile)
        profile.emptyOutputFolder = True
        adjust(profile)
        ' The compile reports to the progress dialog; one made on this test's thread takes the
        ' reports without waiting for another thread's message loop.
        HelpSettings.ProgressDialog = New ProgressDlg()
        Dim compiler As New HelpCompiler(New Preferences())
        compiler.CompileProject(dte, profile, New List(Of ProjectProfile) From {profile})
        Dim pages As New Dictionary(Of String, String)
        ' Only .htm files directly in the output folder are read; the backslashes are turned into
        ' slashes so the path also resolves where slash is the separator.
        For Each file As String In Directory.GetFiles(profile.ResolvedOutputPath.Replace("\", "/"), "*.htm")
            ' Links are dropped, so the text reads as the page shows it.
            Dim text As String = Regex.Replace(IO.File.ReadAllText(file), "<a [^>]*>|</a>", "")
            ' The non-greedy match takes the first h1 of each page as its key; a page without one
            ' is keyed by the empty string, and pages sharing a title overwrite each other, the
            ' last one read winning.
            Dim title As Match = Regex.Match(text, "<h1>(.*?)</h1>")
            pages(title.Groups(1).Value) = text
        Next
        Return pages
    End Function

    <Fact>
    Public Sub CompiledPagesCarryTheSummariesAndBothSyntaxBlocks()
        Dim dte As EnvDTE.DTE = OpenSample()
        Try
            ' Sub(p) Return leaves the loaded profile unchanged.
            Dim vb = Compile(dte, "VbLib", Sub(p) Return)
            Assert.Contains("<p>The area of the circle.</p>", vb("Circle.Area Method"))
            ' The same page is expected to carry both the VB and the C# syntax of the method.
            Assert.Contains("<pre>Public Function Area() As Double", vb("Circle.Area Method"))
            Assert.Contains("<pre>public double Area()", vb("Circle.Area Method"))
            Assert.Contains("Public Class Circle", vb("Circle Class"))

            ' A field made with new does not hide an inherited one.
            Dim counter As String = Path.Combine(Path.GetDirectoryName(dte.Solution.FullName), "CsLib", "Counter.cs")
            ' Adds a public field after the line ending in "Direction.Up;" in the copied
            ' Counter.cs; reopening the solution makes the compile read the changed file.
            IO.File.WriteAllText(counter, IO.File.ReadAllText(counter).Replace("Direction.Up;", "Direction.Up;" & vbCrLf & "        /// <summary>The log.</summary>" & vbCrLf & "        public System.Text.StringBuilder Log = new System.Text.StringBuilder();"))
            dte.Solution.Open(dte.Solution.FullName)
            Dim cs = Compile(dte, "CsLib", Sub(p) Return)
            Assert.Contains("<pre>Public Log As StringBuilder", cs("Log Field"))
            Assert.Contains("<p>Adds one to the count.</p>", cs("Counter.Increment Method"))
            Assert.Contains("<pre>public int Increment()", cs("Counter.Increment Method"))
            Assert.Contains("<pre>Public Function Increment() As Integer", cs("Counter.Increment Method"))
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub KindVisibilityAndRegexFiltersDecideWhichMembersGetPages()
        Dim dte As EnvDTE.DTE = OpenSample(
            "''' <summary>A part.</summary>" & vbCrLf &
            "Public Class Part" & vbCrLf &
            "    Inherits System.ComponentModel.Component" & vbCrLf &
            "End Class" & vbCrLf)
        Try
            Dim defaults = Compile(dte, "VbLib", Sub(p) Return)
            ' m_radius is private, and the default profile gives private members no page.
            Assert.False(defaults.Keys.Any(Function(t) t.Contains("m_radius")))
            Assert.True(defaults.ContainsKey("Circle.Area Method"))
            ' A protected property inherited from outside the solution.
            Assert.Contains("DesignMode", defaults("Part Class"))

            ' comPrivate brings private members in and comMethod drops methods; the regex excludes
            ' names matching .*Radius, which catches Radius but not m_radius, since the match is
            ' case-sensitive and m_radius has a lower-case r.
            Dim filtered = Compile(dte, "VbLib", Sub(p)
                                                     p.comPrivate = True
                                                     p.comMethod = False
                                                     Dim exclude As New RegexFilter()
                                                     exclude.IsInclude = False
                                                     exclude.Condition = New RegexCondition("", ".*Radius")
                                                     p.regexFilters.Add(exclude)
                                                 End Sub)
            Assert.True(filtered.Keys.Any(Function(t) t.Contains("m_radius")))
            ' Area is gone because methods are off, not because of the regex.
            Assert.False(filtered.ContainsKey("Circle.Area Method"))
            Assert.False(filtered.ContainsKey("Circle.Radius Property"))
            ' Kind is a property and does not match .*Radius, so it keeps its page.
            Assert.True(filtered.ContainsKey("Circle.Kind Property"))
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub AMemberWithoutACommentInheritsTheOneItImplements()
        Dim dte As EnvDTE.DTE = OpenSample(
            "Namespace Shapes" & vbCrLf &
            "    ''' <summary>A square.</summary>" & vbCrLf &
            "    Public Class Square" & vbCrLf &
            "        Implements IShape" & vbCrLf &
            "        Public ReadOnly Property Kind() As ShapeKind Implements IShape.Kind" & vbCrLf &
            "            Get" & vbCrLf &
            "                Return ShapeKind.Angular" & vbCrLf &
            "            End Get" & vbCrLf &
            "        End Property" & vbCrLf &
            "        Public Function Area() As Double Implements IShape.Area" & vbCrLf &
            "            Return 1" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf,
            "Imports I = System.IO" & vbCrLf &
            "Namespace Shapes" & vbCrLf &
            "    ''' <summary>A list of numbers.</summary>" & vbCrLf &
            "    Public Class IntList" & vbCrLf &
            "        Inherits List(Of Integer)" & vbCrLf &
            "        Implements IDisposable" & vbCrLf &
            "        ''' <summary>Frees it.</summary>" & vbCrLf &
            "        Public Sub Dispose() Implements IDisposable.Dispose" & vbCrLf &
            "        End Sub" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf,
            "Namespace Shapes" & vbCrLf &
            "    ''' <summary>A step.</summary>" & vbCrLf &
            "    Public Interface IStep" & vbCrLf &
            "        ''' <summary>Steps once.</summary>" & vbCrLf &
            "        Function Increment() As Integer" & vbCrLf &
            "    End Interface" & vbCrLf &
            "    ''' <summary>A stepper.</summary>" & vbCrLf &
            "    Public Class Stepper" & vbCrLf &
            "        Implements Sample.CsLib.ICounter, IStep" & vbCrLf &
            "        Public Function Increment() As Integer Implements Sample.CsLib.ICounter.Increment, IStep.Increment" & vbCrLf &
            "            Return 1" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        Try
            Dim pages = Compile(dte, "VbLib", Sub(p) Return)
            ' A generic base written without its namespace, and an alias that is only the first
            ' letter of an implemented interface.
            Assert.Contains("Inherited from List<T>", pages("IntList Class"))
            Assert.Contains("Implements IDisposable", pages("IntList Class"))
            Assert.Contains("IDisposable.Dispose", pages("IntList.Dispose Method"))
            ' Takes the first paragraph after the interface page's h1, its summary, and expects
            ' Square.Area, which has no comment of its own, to show the same text.
            Dim interfaceSummary As String = Regex.Match(pages("IShape.Area Method"), "<h1>.*?</h1>\s*<p>(.*?)</p>").Groups(1).Value
            Assert.NotEmpty(interfaceSummary)
            Assert.Contains("<p>" & interfaceSummary & "</p>", pages("Square.Area Method"))
            ' An implemented member of another project's interface has no comment here, and the
            ' next one is taken.
            Assert.Contains("<p>Steps once.</p>", pages("Stepper.Increment Method"))
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub TypesOutsideANamespaceBlockGetTheRootNamespacePage()
        Dim dte As EnvDTE.DTE = OpenSample(
            "''' <summary>An order.</summary>" & vbCrLf &
            "Public Class Order" & vbCrLf &
            "End Class" & vbCrLf)
        Try
            Dim pages = Compile(dte, "VbLib", Sub(p) Return)
            ' Order is declared outside any Namespace block, so it is listed on the page of the
            ' root namespace Sample.VbLib.
            Assert.Contains("Order", pages("Sample.VbLib Namespace"))
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub AClassDiagramBecomesAnImageWithItsMapInTheDefaultOutputFolder()
        Dim dte As EnvDTE.DTE = OpenSample(
            "Namespace Shapes" & vbCrLf &
            "    ''' <summary>An order.</summary>" & vbCrLf &
            "    ''' <remarks>Overview: $DIAGRAM$Shop.cd$DIAGRAM-END$</remarks>" & vbCrLf &
            "    Public Class Order" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        Try
            ' Shop.cd is written next to the project file, where the $DIAGRAM$ macro in Order's
            ' remarks names it.
            IO.File.WriteAllText(Path.Combine(Path.GetDirectoryName(FindProject(dte, "VbLib").FullName), "Shop.cd"),
                "<ClassDiagram><Class Name=""Sample.VbLib.Shapes.Order""><Position X=""0.5"" Y=""0.5"" /></Class></ClassDiagram>")
            Dim outputPath As String = Nothing
            Dim pages = Compile(dte, "VbLib", Sub(p)
                                                  ' Macros in comments are enabled, so the $DIAGRAM$
                                                  ' text is expanded; outputPath is captured inside
                                                  ' adjust because Compile returns only the pages.
                                                  p.allowMacrosInComments = True
                                                  outputPath = p.ResolvedOutputPath
                                              End Sub)
            ' Exactly one image is expected for the diagram, its name carrying a generated suffix
            ' after diagram_Shop_.
            Assert.Single(Directory.GetFiles(outputPath.Replace("\", "/"), "diagram_Shop_*.png"))
            Assert.Matches("<img src=""diagram_Shop_\w+\.png"" usemap=""#diagram_Shop_\w+""", pages("Order Class"))
            ' The page is expected to carry an image map with a clickable rectangle for Order,
            ' named by its full name.
            Assert.Contains("<area shape=""rect"" coords=""58,58,202,100"" alt=""Sample.VbLib.Shapes.Order""", pages("Order Class"))
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub IncludedParagraphsKeepTheirOrderAndNestedGenericReferencesTheirNames()
        Dim dte As EnvDTE.DTE = OpenSample(
            "Namespace Shapes" & vbCrLf &
            "    ''' <summary>A holder of <see cref=""System.Collections.Generic.Dictionary{System.String, System.Collections.Generic.List{System.Int32}}""/>" & vbCrLf &
            "    ''' filled by <see cref=""Holder.Fill(List{Double})""/>.</summary>" & vbCrLf &
            "    ''' <remarks><include file=""Notes.xml"" path=""doc/p/*""/></remarks>" & vbCrLf &
            "    Public Class Holder" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        Try
            IO.File.WriteAllText(Path.Combine(Path.GetDirectoryName(FindProject(dte, "VbLib").FullName), "Notes.xml"),
                "<doc><p><para>One</para><para>Two</para></p></doc>")
            Dim holder As String = Compile(dte, "VbLib", Sub(p) Return)("Holder Class")
            ' Nested generic crefs are expected with angle brackets and short type names, both for
            ' a full name and for a short one with a parameter list.
            Assert.Contains("Dictionary<String, List<Int32>>", holder)
            Assert.Contains("Fill(List<Double>)", holder)
            Assert.Matches("One</p>\s*<p>Two", holder)
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub FormsOtherSyntaxesUserTagsTypeParametersAndPlatformsShowOnThePages()
        Dim dte As EnvDTE.DTE = OpenSample(
            "Namespace Model" & vbCrLf &
            "    ''' <summary>The main form.</summary>" & vbCrLf &
            "    Public Class MainForm" & vbCrLf &
            "        Inherits System.Windows.Forms.Form" & vbCrLf &
            "    End Class" & vbCrLf &
            "    ''' <summary>An order.</summary>" & vbCrLf &
            "    Public Class Order" & vbCrLf &
            "        ''' <summary>Adds a line.</summary>" & vbCrLf &
            "        ''' <typeparam name=""T"">The line's kind.</typeparam>" & vbCrLf &
            "        ''' <user1>Checked by QA.</user1>" & vbCrLf &
            "        Public Sub AddLine(Of T)(ByVal price As Decimal)" & vbCrLf &
            "        End Sub" & vbCrLf &
            "        ''' <summary>Counts the lines.</summary>" & vbCrLf &
            "        Public Function Count() As Long" & vbCrLf &
            "        End Function" & vbCrLf &
            "    End Class" & vbCrLf &
            "End Namespace" & vbCrLf)
        Try
            Dim pages = Compile(dte, "VbLib", Sub(p)
                                                  ' showFormsSeparate is expected to list MainForm,
                                                  ' which derives from Form, in a Forms table of its
                                                  ' own; the framework value is expected as an XNA
                                                  ' Framework section.
                                                  p.showFormsSeparate = True
                                                  p.supportedXnaFramework = "4.0"
                                              End Sub)
            Assert.Matches("<h2>Forms</h2><table>\s*<tr><td>MainForm</td>", pages("Sample.VbLib.Model Namespace"))
            ' The title of the generic method's page starts with Order.AddLine but continues with
            ' its type parameter, so it is found by prefix.
            Dim addLine As String = pages.First(Function(page) page.Key.StartsWith("Order.AddLine")).Value
            Assert.Contains("<h3>C++</h3>", addLine)
            Assert.Contains("<h3>JScript</h3>", addLine)
            ' Long is expected as __int64 in the C++ syntax.
            Assert.Contains("public: __int64 Count()", pages("Order.Count Method"))
            Assert.Contains("<h2>User Field 1</h2>" & vbCrLf & "<p>Checked by QA.</p>", addLine)
            ' Only user field 1 is filled, so no heading is expected for field 2.
            Assert.DoesNotContain("User Field 2", addLine)
            Assert.Matches("<h2>Type Parameters</h2>\s*<dl>\s*<dt><i>T</i></dt><dd>The line's kind.</dd>", addLine)
            Assert.Contains("<h2>XNA Framework</h2>" & vbCrLf & "<p>4.0</p>", addLine)
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub FilesOfOneNameInTwoFoldersGetTheirPagesAndTheXmlDocumentationFileIsNamedByTheAssembly()
        Dim dte As EnvDTE.DTE = OpenSample({
            New KeyValuePair(Of String, String)("A\Item.vb", "Namespace Alpha" & vbCrLf & "    ''' <summary>An alpha item.</summary>" & vbCrLf & "    Public Class AlphaItem" & vbCrLf &
                "        ''' <summary>Makes an item of a price.</summary>" & vbCrLf & "        Public Shared Widening Operator CType(ByVal price As Decimal) As AlphaItem" & vbCrLf & "        End Operator" & vbCrLf &
                "    End Class" & vbCrLf & "End Namespace" & vbCrLf),
            New KeyValuePair(Of String, String)("B\Item.vb", "Namespace Beta" & vbCrLf & "    ''' <summary>A beta item.</summary>" & vbCrLf & "    Public Class BetaItem" & vbCrLf & "    End Class" & vbCrLf & "End Namespace" & vbCrLf)})
        Try
            ' With comWriteDescription on, an XML documentation file named after the assembly,
            ' Sample.VbLib.xml, is expected next to the project file; the two Item.vb files share
            ' a name but lie in different folders.
            Dim pages = Compile(dte, "VbLib", Sub(p) p.comWriteDescription = True)
            Assert.Contains("AlphaItem", pages("Sample.VbLib.Alpha Namespace"))
            Assert.Contains("BetaItem", pages("Sample.VbLib.Beta Namespace"))
            Assert.True(pages.ContainsKey("BetaItem Class"))

            Dim xml As String = IO.File.ReadAllText(Path.Combine(Path.GetDirectoryName(FindProject(dte, "VbLib").FullName), "Sample.VbLib.xml"))
            Assert.Matches("<member name=""T:Sample.VbLib.Beta.BetaItem"">\s*<summary>\s*A beta item.</summary>", xml)
            ' The widening CType operator is expected as op_Implicit, with its return type after
            ' the tilde.
            Assert.Contains("<member name=""M:Sample.VbLib.Alpha.AlphaItem.op_Implicit(System.Decimal)~Sample.VbLib.Alpha.AlphaItem"">", xml)
        Finally
            dte.Quit()
        End Try
    End Sub

    <Fact>
    Public Sub ThreadSafetyAuthorVersionRevisionPermissionsAndObsoleteShowOnlyWhereGiven()
        Dim dte As EnvDTE.DTE = OpenSample(
            "''' <summary>A store.</summary>" & vbCrLf &
            "''' <threadsafety static=""true"" instance=""false"">Lock before use.</threadsafety>" & vbCrLf &
            "''' <author>Ann Smith</author>" & vbCrLf &
            "''' <version>2.1</version>" & vbCrLf &
            "''' <revision>7</revision>" & vbCrLf &
            "''' <permission cref=""System.Security.PermissionSet"">Full trust.</permission>" & vbCrLf &
            "Public Class Store" & vbCrLf &
            "    ''' <summary>Looks an item up.</summary>" & vbCrLf &
            "    <Obsolete(""Use Find instead."")>" & vbCrLf &
            "    Public Sub Lookup()" & vbCrLf &
            "    End Sub" & vbCrLf &
            "End Class" & vbCrLf)
        Try
            Dim pages = Compile(dte, "VbLib", Sub(p) Return)
            Dim store As String = pages("Store Class")
            ' Both thread-safety flags become fixed sentences, followed by the element's own text.
            Assert.Matches("<h2>Thread Safety</h2>\s*<p>\s*Static members of this type are safe for multithreaded operations.\s*Instance members of this type are not safe for multithreaded operations.\s*Lock before use.</p>", store)
            Assert.Matches("<h2>Author</h2>\s*<p>Ann Smith</p>", store)
            Assert.Matches("<h2>Version</h2>\s*<p>2.1</p>", store)
            Assert.Matches("<h2>Revision</h2>\s*<p>7</p>", store)
            Assert.Matches("<h2>Permissions</h2>\s*<ul>\s*<li>Full trust.</li>", store)
            Assert.Contains("Use Find instead.", pages("Store.Lookup Method"))

            ' Circle has none of these tags, so none of the five headings may appear on its page.
            Dim circle As String = pages("Circle Class")
            For Each heading As String In {"Thread Safety", "Author", "Version", "Revision", "Permissions"}
                Assert.DoesNotContain("<h2>" & heading & "</h2>", circle)
            Next
        Finally
            dte.Quit()
        End Try
    End Sub

    ''' <summary>
    ''' A solution compiled into one file, as a template without SPLIT gives it, with another
    ''' extension for that file than for the pages.
    ''' </summary>
    <Fact>
    Public Sub ASolutionInOneFileKeepsItsTopicsAndIndexInTheProjectFile()
        Dim dte As EnvDTE.DTE = OpenSample()
        Try
            ' The solution profile gives the included projects; each is loaded with the profile
            ' name recorded for it rather than "default".
            Dim solutionProfile As SolutionProfile = SolutionProfileStore.LoadNamedProfile(dte, "default")
            Dim profiles As New List(Of ProjectProfile)
            For Each p As EnvDTE.Project In solutionProfile.GetIncludedProjects(dte.Solution)
                Dim profile As New ProjectProfile()
                ProjectSettings2.LoadProfileForProject(p, solutionProfile.GetProjectInfo(p).ProfileName, profile)
                profiles.Add(profile)
            Next
            Dim common As CommonProfile = solutionProfile.CommonProjectProfile
            Dim template As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".vbdt")
            ' The template is copied with two exact text swaps; if either text is not in the
            ' template, that swap does nothing.
            IO.File.WriteAllText(template, IO.File.ReadAllText(common.templatePath.Replace("\", "/")).Replace("$SPLIT$ 1", "$SPLIT$ 0").Replace("$PROJECT-EXT$ .htm", "$PROJECT-EXT$ .html"))
            common.templatePath = template
            HelpSettings.ProgressDialog = New ProgressDlg()
            Call New HelpCompiler(New Preferences()).CompileSolution(dte, profiles, common)
            Dim output As String() = Directory.GetFiles(common.ResolvedOutputPath.Replace("\", "/"))
            ' With one-file output exactly one file is expected, and its extension is the
            ' project's .html rather than the pages' .htm.
            Assert.Equal({"SOLUTION-WIDE PROPERTIES.html"}, output.Select(Function(f) Path.GetFileName(f)))
            ' Circle's topic must be inside that single file.
            Assert.Contains("<h1>Circle ", IO.File.ReadAllText(output(0)))
        Finally
            dte.Quit()
        End Try
    End Sub

End Class
