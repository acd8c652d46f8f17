' Finds and describes the code elements that contain an edit point by querying the Visual Studio
' code model for the file that holds the point. GetCodeElementSignature builds a name (plus a
' prototype for events, functions and properties), which DescribeCodeElement and
' GetElementsAtInsertionPoint turn into readable text. FindCommentTargetElement first steps past
' comment-prefixed lines and attributes, then hands the resulting point to FindCodeElementAtPoint.
' Each lookup reaches the code model through point.Parent.Parent.ProjectItem and treats a throwing
' CodeElementFromPoint call as no element of that kind.
Imports EnvDTE
Imports EnvDTE80

Friend Class CodeElementHelper

    'This function is a helper that get a user friendly list of code elements on the given point
    Public Shared Function GetElementsAtInsertionPoint(ByVal point As EnvDTE.EditPoint) As String
        Dim kind As EnvDTE.vsCMElement
        Try
            Dim codeModel As EnvDTE.FileCodeModel = DteProjectHelper.GetFileCodeModel(point.Parent.Parent.ProjectItem)
            Dim list As String = ""
            ' kind is never assigned, but as an enum value its GetType still works, so the loop
            ' visits every vsCMElement value.
            For Each kind In [Enum].GetValues(kind.GetType())
                Dim elem As EnvDTE.CodeElement
                Try
                    ' CodeElementFromPoint throws when no element of the requested kind encloses
                    ' the point, so the catch turns that into Nothing and the loop moves on.
                    elem = codeModel.CodeElementFromPoint(point, kind)
                Catch
                    elem = Nothing
                End Try
                If (elem IsNot Nothing) Then
                    list += DescribeCodeElement(elem) + ControlChars.NewLine
                End If
            Next
            Return "The following elements contain the insertion point:" + ControlChars.NewLine + ControlChars.NewLine + list
        Catch ex As Exception
            ' Any failure, such as a missing code model, comes back as the exception text instead
            ' of being thrown to the caller.
            Return ex.ToString
        End Try
    End Function

    'This function is a helper that get a user friendly string for the code element that is passed
    Public Shared Function DescribeCodeElement(ByVal element As EnvDTE.CodeElement) As String
        Dim signature As String = GetCodeElementSignature(element)
        Return String.Format("{0} ({1} at line {2})", signature, element.Kind.ToString, CStr(element.StartPoint.Line))
    End Function

    'This function is a helper that get a code element real name (fully qualified name + prototype for methods & properties)
    Public Shared Function GetCodeElementSignature(ByVal element As EnvDTE.CodeElement) As String
        Dim signature As String
        Try
            ' FullName can throw for some elements, so the name falls back to Name and then to an
            ' empty string.
            signature = element.FullName
        Catch
            Try
                signature = element.Name
            Catch
                signature = String.Empty
            End Try
        End Try
        Try
            Dim prototype As String = ""
            Select Case element.Kind
                Case EnvDTE.vsCMElement.vsCMElementEvent
                    prototype = CType(element, EnvDTE80.CodeEvent).Prototype(8)
                Case EnvDTE.vsCMElement.vsCMElementFunction
                    prototype = CType(element, EnvDTE80.CodeFunction2).Prototype(8)
                Case EnvDTE.vsCMElement.vsCMElementProperty
                    prototype = CType(element, EnvDTE80.CodeProperty2).Prototype(8)
            End Select
            ' The prototype is appended to the full name, so overloads with the same name give
            ' different signatures.
            signature += (prototype)
        Catch
        End Try
        Return signature
    End Function

    'This is a helper function that get the Code Element on the point, if any
    Public Shared Function FindCommentTargetElement(ByVal point As EnvDTE.EditPoint, ByVal commentPrefix As String) As EnvDTE.CodeElement
        ' A copy is moved so the caller's point stays where it was.
        Dim searchPoint As EnvDTE.EditPoint = point.CreateEditPoint()
        'Skip Xml Comment
        Dim isVbComment As Boolean = False
        While Not searchPoint.AtEndOfDocument
            searchPoint.StartOfLine()
            ' Trimming lets indented comment lines match the prefix.
            Dim lineContent As String = searchPoint.GetText(searchPoint.LineLength).Trim()
            If Not (lineContent.StartsWith(commentPrefix)) Then
                Exit While
            End If
            Dim previousLine As Integer = searchPoint.Line
            searchPoint.LineDown(1)
            isVbComment = True
            ' LineDown does not move on the last line, so jumping to the end of the document ends
            ' the loop.
            If searchPoint.Line = previousLine Then
                searchPoint.EndOfDocument()
            End If
        End While
        If isVbComment Then
            If Not searchPoint.AtEndOfDocument Then
                ' Stepping to the last character of the line after the comment block puts the
                ' point inside the declaration, not in front of it.
                searchPoint.EndOfLine()
                'In case of the line is not empty
                If searchPoint.LineLength > 0 Then
                    searchPoint.CharLeft(1)
                End If
            Else
                ' A comment block that runs to the end of the document documents nothing.
                Return Nothing
            End If
        End If
        'If the point is on an attribute, continue from the element that owns the attribute
        Dim attributeElement As EnvDTE.CodeElement = Nothing
        Dim codeModel As EnvDTE80.FileCodeModel2 = TryCast(DteProjectHelper.GetFileCodeModel(point.Parent.Parent.ProjectItem), EnvDTE80.FileCodeModel2)
        Try
            attributeElement = codeModel.CodeElementFromPoint(searchPoint, vsCMElement.vsCMElementAttribute)
        Catch
        End Try
        If (attributeElement IsNot Nothing) Then
            Dim codeAttr As EnvDTE80.CodeAttribute2 = CType(attributeElement, EnvDTE80.CodeAttribute2)
            Try
                ' The attribute collection's parent is the element that carries the attribute, so
                ' the search continues from that element's start.
                searchPoint = CType(codeAttr.Collection.Parent, EnvDTE.CodeElement).StartPoint.CreateEditPoint()
                isVbComment = True
            Catch
                Return Nothing
            End Try
        End If
        If Not isVbComment Then
            ' StartOfLine has moved searchPoint, so the caller's point is used to keep the caret
            ' column when no comment or attribute was skipped.
            Return FindCodeElementAtPoint(point)
        End If
        Return FindCodeElementAtPoint(searchPoint)
    End Function

    Friend Shared Function FindCodeElementAtPoint(ByVal point As EnvDTE.EditPoint) As EnvDTE.CodeElement
        Dim codeElement As EnvDTE.CodeElement = Nothing
        Dim codeModel As EnvDTE80.FileCodeModel2 = TryCast(DteProjectHelper.GetFileCodeModel(point.Parent.Parent.ProjectItem), EnvDTE80.FileCodeModel2)
        ' Members come before types and namespaces, so a caret inside a method body returns the
        ' function and not its class.
        Dim elements() As EnvDTE.vsCMElement = {vsCMElement.vsCMElementVariable, vsCMElement.vsCMElementProperty, vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementDeclareDecl, vsCMElement.vsCMElementEvent, vsCMElement.vsCMElementDelegate, vsCMElement.vsCMElementEnum, vsCMElement.vsCMElementStruct, vsCMElement.vsCMElementClass, vsCMElement.vsCMElementModule, vsCMElement.vsCMElementInterface, vsCMElement.vsCMElementNamespace}
        For Each element As vsCMElement In elements
            Try
                codeElement = codeModel.CodeElementFromPoint(point, element)
                If codeElement Is Nothing Then
                    Continue For
                End If
            Catch
                Continue For
            End Try
            Exit For
        Next
        ' Nothing is returned when no listed kind encloses the point.
        Return codeElement
    End Function
End Class
