' Expands include elements in a documentation comment's XML by splicing in nodes that an XPath
' selects from other XML files. ResolveIncludes parses the comment, drops an empty summary,
' gathers the include nodes, asks LoadIncludeFragments for fragments resolved against the source
' file, inserts them and then removes the includes. Parsed files stay in a shared cache keyed by
' path until ResetCache. A failing include is removed without replacement, and a wider failure
' returns the comment unchanged.
Imports System.Xml
Imports System.Xml.XPath

Friend Class DocumentIncluder
    Private Shared navigatorCache As Dictionary(Of String, XPathNavigator) = _
        New Dictionary(Of String, XPathNavigator)
    Public Sub New()
    End Sub
    Friend Function ResolveIncludes(ByVal commentXml As String, _
                              ByVal sourceFile As String) As String
        Try
            Dim documentXml As XmlDocument = New XmlDocument
            documentXml.XmlResolver = Nothing
            documentXml.LoadXml(commentXml)
            ' Only the first summary in document order is checked, and it is dropped only when it
            ' holds nothing but whitespace.
            Dim summaryNode As XmlNode = documentXml.DocumentElement.SelectSingleNode("//summary")
            If summaryNode IsNot Nothing Then
                If summaryNode.InnerXml.Trim.Length = 0 Then
                    summaryNode.ParentNode.RemoveChild(summaryNode)
                End If
            End If
            Dim includeNodes As XmlNodeList = documentXml.DocumentElement.SelectNodes("//include")
            ' Copying into a list fixes the set of include nodes before the document is edited.
            Dim nodes As List(Of XmlNode) = New List(Of XmlNode)
            Dim node As XmlNode
            For Each node In includeNodes
                nodes.Add(node)
            Next
            includeNodes = Nothing
            For Each node In nodes
                Try
                    ' A missing file or path attribute makes GetNamedItem return Nothing, so Value
                    ' throws and the catch skips this include; it is still removed below.
                    Dim file As String = node.Attributes.GetNamedItem("file").Value
                    Dim path As String = node.Attributes.GetNamedItem("path").Value
                    Dim list As List(Of String) = LoadIncludeFragments(sourceFile, file, path)
                    If list IsNot Nothing Then
                        Dim s As String
                        ' Each fragment goes directly before the include node, so fragments keep
                        ' the list order.
                        For Each s In list
                            Dim newNode As XmlDocumentFragment = documentXml.CreateDocumentFragment
                            ' Malformed fragment text throws here, and fragments already inserted
                            ' from the same list stay in place.
                            newNode.InnerXml = s
                            node.ParentNode.InsertBefore(newNode, node)
                        Next
                    End If
                Catch
                End Try
            Next
            ' Removal waits until all insertions are done, because each include node is the anchor
            ' for InsertBefore.
            For Each node In nodes
                node.ParentNode.RemoveChild(node)
            Next
            Return documentXml.OuterXml
        Catch
            Return commentXml
        End Try
    End Function
    Friend Function LoadIncludeFragments(ByVal sourceFile As String, ByVal includeFile As String, ByVal xpath As String) As List(Of String)
        ' sourceFile must be absolute; for example C:\proj\a.vb with docs/x.xml gives
        ' C:\proj\docs\x.xml.
        Dim includeUri As New Uri(New Uri(sourceFile), includeFile)
        Return LoadFragmentsFromFile(includeUri.LocalPath, xpath)
    End Function
    Friend Shared Sub ResetCache()
        navigatorCache = New Dictionary(Of String, XPathNavigator)
    End Sub
    Private Function LoadFragmentsFromFile(ByVal filePath As String, _
                                  ByVal xpath As String) As List(Of String)
        Dim list As List(Of String) = Nothing
        Try
            Dim navigator As XPathNavigator
            If Not navigatorCache.TryGetValue(filePath, navigator) Then
                Dim settings As New XmlReaderSettings
                settings.DtdProcessing = DtdProcessing.Ignore
                settings.XmlResolver = Nothing
                Using reader As XmlReader = XmlReader.Create(filePath, settings)
                    Dim doc As New XPathDocument(reader)
                    navigator = doc.CreateNavigator
                End Using
                ' Only files that parsed are cached, so a failed load is retried on the next call.
                navigatorCache.Add(filePath, navigator)
            End If
            If Not xpath.StartsWith("/") Then xpath = "/" & xpath
            ' For example, doc/member[@name='X']/summary becomes /doc/member[@name='X']/summary
            ' and yields only the first match, while other paths yield every match.
            Dim isSummary As Boolean = xpath.EndsWith("]/summary")
            list = New List(Of String)
            If isSummary Then
                Dim node As XPathNavigator = navigator.SelectSingleNode(xpath)
                If node Is Nothing Then Exit Try
                list.Add(node.OuterXml)
            Else
                Dim iterator As XPathNodeIterator = navigator.Select(xpath)
                While iterator.MoveNext
                    list.Add(iterator.Current.OuterXml)
                End While
            End If
        Catch
        End Try
        ' Nothing means loading failed or xpath was Nothing, while a bad XPath gives an empty
        ' list.
        Return list
    End Function
End Class
