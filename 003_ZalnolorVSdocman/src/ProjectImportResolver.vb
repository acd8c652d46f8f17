' Resolves short type names for a source file in the same way as CodeImportResolver, but its
' import list also holds the imports defined for the whole project. For a VB project these come
' from the project object. When that object cannot be read as one, the namespaces come from the
' web site's web.config, loaded from disk or, failing that, from the text of the config document
' in the editor. The list is built the first time Imports is used and then cached. ResolveTypeName
' and ResolveFieldTypeName walk it through the enclosing-scope, alias and prefix stages, and set
' remainder to what an alias left over.
Imports System.Xml

Friend Class ProjectImportResolver
    Implements IPathResolver

    Private _projectItem As EnvDTE.ProjectItem
    ''' <summary>
    ''' Stays Nothing until Imports is first read; the list built then, file and project imports
    ''' together, is reused for the object's lifetime.
    ''' </summary>
    Private _imports As ImportCollection = Nothing

    Friend ReadOnly Property ProjectItem() As EnvDTE.ProjectItem Implements IPathResolver.ProjectItem
        Get
            Return _projectItem
        End Get
    End Property

    Friend ReadOnly Property [Imports]() As ImportCollection Implements IPathResolver.Imports
        Get
            If _imports Is Nothing Then _imports = GetImports()
            Return _imports
        End Get
    End Property

    Sub New(ByVal pi As EnvDTE.ProjectItem)
        _projectItem = pi
    End Sub


    ''' <summary>
    ''' Resolve CodeClass type.
    ''' </summary>
    ''' <param name="type">Class name.</param>
    ''' <param name="member">Source object.</param>
    ''' <param name="remainder">Class name remainder after substitution using particular import.</param>
    Friend Function ResolveTypeName( _
        ByVal type As String, _
        ByVal member As CodeMember2, _
        Optional ByRef remainder As String = "") As String _
        Implements IPathResolver.ResolveTypeName

        ' remainder keeps the whole original name unless an alias match cuts it or resolution
        ' fails and sets it to "-".
        remainder = type
        If member Is Nothing Then
            remainder = "-"
            Return type
        End If

        Dim [global] As CommentRepository = member.Repository
        'resolution using elements in the same namespace
        Dim fullName As String
        ' An exception in the conversion or the repository lookups is swallowed, and resolution
        ' falls through to the known-member, alias and prefix stages.
        Try
            type = TypeReference.ToMetadataName(type, True)
            If Not [global].AllItems.ContainsCrefId(type) Then
                'resolve nested class
                fullName = member.ParentFullName
                ' Example: parent "N.Outer" and type "Inner" tests "N.Outer.Inner", then
                ' "N.Inner". Then no dot is left and the Try block is exited.
                Do
                    Dim testedFullName As String = fullName & "." & type
                    If [global].AllItems.ContainsCrefId(testedFullName) Then
                        Return testedFullName
                    End If
                    Dim i As Integer = fullName.LastIndexOf("."c)
                    If i >= 0 Then fullName = fullName.Substring(0, i)
                    If i < 0 Then Exit Try
                Loop
            End If
            Return type
        Catch
        End Try

        If [global].MemberResolverInstance.MemberExists(type) Then
            Return type
        End If

        'resolution using imports
        For Each codeImport As ImportEntry In [Imports]
            If codeImport.AliasName.Length = 0 Then Continue For
            If type = codeImport.AliasName OrElse type.StartsWith(codeImport.AliasName & ".") Then
                ' Math.Min keeps the cut inside the string: with alias "Col", remainder
                ' "Col.ArrayList" becomes "ArrayList", and an exact "Col" becomes empty.
                remainder = remainder.Substring(Math.Min(codeImport.AliasName.Length + 1, remainder.Length))
                Return codeImport.Value + type.Substring(codeImport.AliasName.Length)
            End If
        Next

        'resolution by adding prefix to each import namespace
        For Each codeImport As ImportEntry In [Imports]
            ' Aliased and unaliased imports alike are tried as prefixes. The first name known to
            ' the repository or to the member check is returned.
            fullName = codeImport.Value & "." & type
            If [global].AllItems.ContainsCrefId(fullName) Then Return fullName
            If [global].MemberResolverInstance.MemberExists(fullName) Then Return fullName
        Next

        'unable to resolve type
        remainder = "-"
        Return type

    End Function

    ''' <summary>
    ''' Resolve Field type.
    ''' </summary>
    ''' <param name="type">Field type.</param>
    ''' <param name="member">Source object.</param>
    ''' <param name="remainder">Field type remainder after substitution using particular import.</param>
    ''' <returns>Full field type name.</returns>
    Friend Function ResolveFieldTypeName( _
        ByVal type As String, _
        ByVal member As CodeMember2, _
        Optional ByRef remainder As String = "") As String _
        Implements IPathResolver.ResolveFieldTypeName

        remainder = type
        Dim kindPrefix As String = String.Empty
        ' A kind prefix such as "T:" is split off and put back in front of whatever name is
        ' returned.
        If type.Length > 1 AndAlso type.Chars(1) = ":"c Then
            kindPrefix = type.Substring(0, 2)
            type = type.Substring(2)
        End If
        ' Keyword matches return the System name behind the split prefix. They are tested
        ' before the '(' cut, so "Integer()" falls through to the lookups.
        Select Case type
            Case "Object", "object" : Return kindPrefix + "System.Object"
            Case "Byte", "byte" : Return kindPrefix + "System.Byte"
            Case "Short", "short" : Return kindPrefix + "System.Int16"
            Case "Integer", "int" : Return kindPrefix + "System.Int32"
            Case "Long", "long" : Return kindPrefix + "System.Int64"
            Case "Single", "float" : Return kindPrefix + "System.Single"
            Case "Double", "double" : Return kindPrefix + "System.Double"
            Case "Boolean", "bool" : Return kindPrefix + "System.Boolean"
            Case "Char", "char" : Return kindPrefix + "System.Char"
            Case "Decimal", "decimal" : Return kindPrefix + "System.Decimal"
            Case "String", "string" : Return kindPrefix + "System.String"
        End Select

        Dim parenthesisIndex As Integer = type.IndexOf("("c)
        ' Text from the first '(' on is dropped, so a generic or array form is looked up by its
        ' base name.
        If parenthesisIndex >= 0 Then type = type.Substring(0, parenthesisIndex)

        If Not member Is Nothing Then
            Dim [global] As CommentRepository = member.Repository
            ' Only the known-member check is used in this method; repository cref ids are not
            ' consulted.
            If [global].MemberResolverInstance.MemberExists(type) Then
                Return kindPrefix + type
            End If

            'resolution using imports
            For Each ns As ImportEntry In [Imports]
                If ns.AliasName.Length = 0 Then Continue For
                If type = ns.AliasName OrElse type.StartsWith(ns.AliasName & ".") Then
                    ' The skip length counts prefix, alias and dot: with alias "Col",
                    ' "T:Col.ArrayList" leaves "ArrayList", and "T:Col" leaves an empty remainder.
                    remainder = remainder.Substring(Math.Min(kindPrefix.Length + ns.AliasName.Length + 1, remainder.Length))
                    Return kindPrefix + ns.Value + type.Substring(ns.AliasName.Length)
                End If
            Next

            'resolution by adding prefix to each import namespace
            Dim fullName As String
            For Each ns As ImportEntry In [Imports]
                fullName = ns.Value & "." & type
                If [global].MemberResolverInstance.MemberExists(fullName) Then
                    Return kindPrefix + fullName
                End If
            Next

            remainder = "-"
            Return kindPrefix + type

        Else
            remainder = "-"
            Return kindPrefix + type
        End If
    End Function

    Private Function GetImports() As ImportCollection
        'imports from Imports block
        Dim importList As New ImportCollection
        ' Imports written in the file are added first, and project-level imports are appended
        ' after them.
        For Each cmElement As EnvDTE.CodeElement In DteProjectHelper.GetFileCodeModel(ProjectItem).CodeElements
            If cmElement.Kind = EnvDTE.vsCMElement.vsCMElementImportStmt Then
                Try
                    Dim codeImport As EnvDTE80.CodeImport = CType(cmElement, EnvDTE80.CodeImport)
                    Dim imp As ImportEntry = CreateImportEntry(codeImport)
                    importList.Add(imp, imp.Value)
                Catch
                End Try
            End If
        Next
        'VB project imports
        Try
            ' Project-level imports get an empty alias, so only the prefix stage uses them. If the
            ' project object is not a VSProject, the cast throws and the web site branch runs
            ' instead. The same branch also runs if reading the project imports fails part way.
            For Each strImport As String In CType(ProjectItem.ContainingProject.Object, VSLangProj.VSProject).Imports
                Try
                    ' An entry the collection refuses is skipped, so the remaining imports are
                    ' still added.
                    importList.Add(New ImportEntry("", strImport), strImport)
                Catch
                End Try
            Next
        Catch
            'web site imports (always from web.config)
            For Each strImport As String In GetWebNamespaces(ProjectItem.ContainingProject)
                Try
                    importList.Add(New ImportEntry("", strImport), strImport)
                Catch
                End Try
            Next
        End Try
        Return importList

    End Function

    ''' <summary>
    ''' Returns the namespaces listed under pages/namespaces in web.config. Any failure, including a
    ''' project that is not a web site, ends with whatever was collected, which is an empty list
    ''' when nothing was read.
    ''' </summary>
    Private Function GetWebNamespaces(ByVal project As EnvDTE.Project) As LineList
        Dim namespaces As New LineList
        Try
            Dim webSite As VsWebSite.VSWebSite = CType(project.Object, VsWebSite.VSWebSite)
            Dim configPath As String = webSite.URL
            ' Joins the folder and file name: "C:\site\" and "C:\site" both give
            ' "C:\site\web.config".
            If configPath.EndsWith("/") Or configPath.EndsWith("\") Then
                configPath &= "web.config"
            Else
                configPath &= "\web.config"
            End If
            Dim doc As New XmlDocument
            ' With no resolver, external references in the file, such as a DTD, are not fetched
            ' while loading.
            doc.XmlResolver = Nothing
            Try
                ' If the file cannot be read from the path, the text of the web.config project
                ' item is parsed instead. If that fails too, the document stays empty, the queries
                ' below find nothing, and the list is returned empty.
                doc.Load(configPath)
            Catch
                Try
                    doc.LoadXml(GetWebConfigText(project))
                Catch
                End Try
            End Try
            Dim nodes As XmlNodeList
            Dim node As XmlNode
            Dim nsManager As New XmlNamespaceManager(New NameTable)
            ' The first query expects elements in the configuration XML namespace bound to prefix
            ' "c". When it finds nothing, the same path is tried without a namespace, which
            ' matches a plain configuration file.
            nsManager.AddNamespace("c", "http://schemas.microsoft.com/.NetConfiguration/v2.0")
            nodes = doc.SelectNodes("/c:configuration/c:system.web/c:pages/c:namespaces/c:add/@namespace", nsManager)
            If nodes.Count = 0 Then
                nodes = doc.SelectNodes("/configuration/system.web/pages/namespaces/add/@namespace")
            End If
            For Each node In nodes
                ' Each add element's namespace attribute value becomes one list entry.
                namespaces.Add(node.Value)
            Next
        Catch
        End Try
        Return namespaces
    End Function

    ''' <summary>
    ''' Returns the full text of the first project item named web.config, compared without case, as
    ''' read through the editor. It returns an empty string when there is no such item or any step
    ''' fails.
    ''' </summary>
    Private Function GetWebConfigText(ByVal project As EnvDTE.Project) As String
        Try
            Dim text As String = String.Empty
            For Each item As EnvDTE.ProjectItem In project.ProjectItems
                If String.Compare(item.Name, "web.config", True) = 0 Then
                    CType(item.Object, VsWebSite.VSWebProjectItem).Load()
                    Dim selection As EnvDTE.TextSelection = CType(item.Document.Selection, EnvDTE.TextSelection)
                    ' Both ends of the user's selection are saved as edit points before SelectAll.
                    ' The three calls after the text is read rebuild the selection from the old
                    ' anchor to the old active point, so reading the file leaves the editor as it
                    ' was.
                    Dim anchorPoint As EnvDTE.TextPoint = selection.AnchorPoint.CreateEditPoint()
                    Dim activePoint As EnvDTE.TextPoint = selection.ActivePoint.CreateEditPoint()
                    selection.SelectAll()
                    text = selection.Text
                    selection.MoveToAbsoluteOffset(anchorPoint.AbsoluteCharOffset, False)
                    selection.SwapAnchor()
                    selection.MoveToAbsoluteOffset(activePoint.AbsoluteCharOffset, True)
                    Return text
                End If
            Next
            Return text
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' AliasName is set only when the import declares an alias, and Value always receives the
    ''' imported namespace.
    ''' </summary>
    Private Function CreateImportEntry(ByVal codeImport As EnvDTE80.CodeImport) As ImportEntry
        Dim entry As New ImportEntry
        If codeImport.Alias IsNot Nothing Then
            entry.AliasName = codeImport.Alias
        End If
        entry.Value = codeImport.Namespace
        Return entry
    End Function

End Class
