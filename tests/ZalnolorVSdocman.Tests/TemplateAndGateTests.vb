Imports System.IO
Imports Microsoft.Win32
Imports Zalnolor.VSdocman.Settings

''' <summary>
''' The default output template as the compile reads it, the log the compile writes, and the
''' evaluation gate that the commands check.
''' </summary>
Public Class TemplateAndGateTests

    Private Shared ReadOnly TemplatePath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Templates", "html_msdn10_lightweight.vbdt")

    Private Shared Function LoadDefaultTemplate() As TemplateExpander
        Dim template As New TemplateExpander(New ProjectProfile())
        Assert.Equal(0, template.LoadTemplateFile(TemplatePath, "en-US", True))
        Return template
    End Function

    <Fact>
    Public Sub DefaultTemplateExpandsAMethodPageWithItsParameterList()
        Dim template As TemplateExpander = LoadDefaultTemplate()
        Assert.Equal("1", template.GetValue("SPLIT"))
        Assert.Equal(".htm", template.GetValue("MEMBER-EXT"))

        template.SetValue("MEMBER-NAME", "Circle.Area")
        template.SetValue("MEMBER-DESCRIPTION", "Computes the $b$area$bb$.")
        Dim parameters As New EntryCollection
        For Each name As String In {"radius", "scale"}
            Dim parameter As New DocReference(CType(Nothing, CommentRepository))
            parameter.ParameterName = name
            parameter.Label = "The " & name & "."
            parameter.Qualifier = "Double"
            parameter.UseRawText = True
            parameters.Add(parameter)
        Next
        template.SetObjectValue("PARAM-LIST", parameters)

        Dim page As String = template.GetValue("vbdoc-method-body")

        Assert.Contains("<h1>Circle.Area Method</h1>", page)
        Assert.Contains("<p>Computes the <b>area</b>.</p>", page)
        Assert.Contains("<dt><i>radius</i> (Double)</dt><dd>The radius.</dd>", page)
        Assert.Contains("<dt><i>scale</i> (Double)</dt><dd>The scale.</dd>", page)
        ' Sections whose macro is empty are left out.
        Assert.DoesNotContain("Return Value", page)
        Assert.EndsWith("</body></html>", page.TrimEnd())
    End Sub

    <Fact>
    Public Sub TemplateBlocksAndListsFollowTheirArguments()
        Dim template As TemplateExpander = LoadDefaultTemplate()
        template.SetValue("EMPTY", "")
        template.SetValue("FULL", "x")
        template.SetValue("TEXT", "$IFNOTEMPTY$ $EMPTY$" & vbCr & "yes$ELSEIF$no$END-IFNOTEMPTY$" & _
                                  "|$IFNOTEMPTY$ $FULL$" & vbCr & "yes$ELSEIF$no$END-IFNOTEMPTY$")
        Assert.Equal("no|yes", template.GetValue("TEXT"))

        ' An empty or missing list expands its block to nothing; a DOLIST without its end tag
        ' drops only the tag and leaves the rest as text.
        template.SetValue("LIST", "[$DOLIST$ $NO-SUCH-LIST$" & vbCr & "item$END-DOLIST$]")
        Assert.Equal("[]", template.GetValue("LIST"))
        template.SetValue("BROKEN", "[$DOLIST$ $NO-SUCH-LIST$" & vbCr & "item]")
        Assert.Equal("[ $NO-SUCH-LIST$" & vbCr & "item]", template.GetValue("BROKEN"))
        ' A last lone dollar is text.
        template.SetValue("PRICE", "costs 5$")
        Assert.Equal("costs 5$", template.GetValue("PRICE"))
    End Sub

    <Fact>
    Public Sub LogWritesLinesSeparatorsAndEachWarningOnce()
        Dim logFile As String = Path.GetTempFileName()
        Dim logger As New Logging.CompositeLogSink()
        logger.Sinks.Add(New Logging.FileLogSink(logFile))

        logger.Write("Started")
        logger.WriteSeparator()
        logger.WriteEntry("Dead link", "A.vb", 3, 1)
        logger.WriteEntry("Dead link", "A.vb", 3, 1)
        logger.Flush()
        logger.WriteEntry("Dead link", "A.vb", 3, 1)
        logger.WriteEntry("No line", "A.vb", Integer.MinValue, Integer.MinValue)

        Dim lines As String() = File.ReadAllLines(logFile)
        File.Delete(logFile)
        Assert.Equal("Started", lines(0))
        Assert.Equal(New String("-"c, 60), lines(1))
        Assert.Equal(2, lines.Count(Function(l) l.Contains("Dead link")))
        Assert.Contains("A.vb: warning VSdocman: No line", lines)
    End Sub

    ''' <summary>
    ''' The evaluation record lives in the user's registry; the test puts back what was there.
    ''' </summary>
    <Fact>
    Public Sub EvaluationRunsUnregisteredUntilItEnds()
        Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\SuppID\Class")
        Dim saved As Object() = {key.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}"), key.GetValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}")}
        Try
            key.DeleteValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", False)
            key.DeleteValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", False)

            ' A fresh evaluation starts on the first read and lets the commands run.
            EditorBusyState.Refresh()
            Assert.False(EditorBusyState.IsRegistered())
            Assert.False(EditorBusyState.IsBusy())
            Assert.True(RegistryStorage.HasStoredValue())

            ' Builds are counted; past the allowed number the commands stop.
            For i As Integer = 1 To 100
                EditorBusyState.SetBusy(True)
            Next
            EditorBusyState.Refresh()
            Assert.True(EditorBusyState.IsBusy())

            ' So they do once the evaluation period is over.
            key.DeleteValue("{8C4BC6F0-29BE-472d-B67C-6C32DC515201}", False)
            RegistryStorage.SaveDate(DateTime.Now.AddDays(-EditorBusyState.EvaluationDays))
            EditorBusyState.Refresh()
            Assert.True(EditorBusyState.IsBusy())
            Assert.False(EditorBusyState.IsRegistered())
        Finally
            For i As Integer = 0 To 1
                Dim name As String = If(i = 0, "{8C4BC6F0-29BE-472d-B67C-6C32DC515202}", "{8C4BC6F0-29BE-472d-B67C-6C32DC515201}")
                If saved(i) Is Nothing Then key.DeleteValue(name, False) Else key.SetValue(name, saved(i))
            Next
        End Try
    End Sub

End Class
