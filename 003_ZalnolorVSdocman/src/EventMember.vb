' Represents one event declared in code for the documentation generator, reading its data from the
' DTE CodeEvent behind the member element. Most properties read the element once and cache the
' result in a private field. Nearly every read is wrapped so that a failing DTE call yields
' Nothing or a default instead of an exception. Parameters and the cref parameter list come from
' the event's delegate type or, when the type has no CodeType, from parsing the one-line
' declaration. GetImplements feeds GetInheritedComment, which walks implemented and base events
' through the repository's event table to borrow a comment.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Text
Imports EnvDTE
Imports EnvDTE80

Imports VSLangProj
Imports Zalnolor.Controls

Friend Class EventMember

    Inherits CodeMember2

#Region " Private variables "

    ''' <summary>
    ''' Built on first read from the event's delegate type, and stays Nothing while that read fails.
    ''' </summary>
    Private _returnTypeParameter As ParamInfo = Nothing
    ''' <summary>
    ''' Cache of resolved Implements references, set only when the declaration has an Implements
    ''' clause.
    ''' </summary>
    Private _implements As EntryCollection = Nothing
    Private _attributes As List(Of AttributeInfo)

    ''' <summary>
    ''' TriState.True means not yet read, so the IsShared getter keeps asking DTE while the field
    ''' holds True.
    ''' </summary>
    Private _isShared As TriState = TriState.True
    Private _namespace As CodeNamespace = Nothing
    ''' <summary>
    ''' AssemblyOrFamily marks the value as not yet read, so an event that really has that access is
    ''' read again on each call.
    ''' </summary>
    Private _accessibility As vsCMAccess = vsCMAccess.vsCMAccessAssemblyOrFamily
    ''' <summary>
    ''' Cached by GetParentElement; Nothing means the parent is not resolved yet.
    ''' </summary>
    Private _parentElement As CodeElement = Nothing
    ''' <summary>
    ''' Cached by GetParamCollection, including an empty or partial list left by a failed read.
    ''' </summary>
    Private _paramCollection As MemberEntryCollection = Nothing

#End Region ' Private variables

#Region " Base class overrides "

    Protected Friend Overrides Property DteDocComment() As String
        Get
            ' There is no Try here: if the member element is not a CodeEvent, CodeEventElement is
            ' Nothing and this read throws to the caller.
            Return Me.CodeEventElement.DocComment
        End Get
        Set(ByVal value As String)
            Me.CodeEventElement.DocComment = value
        End Set
    End Property

    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                ' Only a successful construction is cached, so a failed one is tried again on the
                ' next read.
                If Me._returnTypeParameter Is Nothing Then
                    Me._returnTypeParameter = New ParamInfo(Me.RealMemberType, Me)
                End If
                Return Me._returnTypeParameter
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Friend Overrides Function GetImplements() As EntryCollection
        Dim all As New EntryCollection
        ' The list is parsed once and kept in _implements. Each entry's label is the name as
        ' resolved or as written, and its cref is the resolved target with the event prefix.
        If Me._implements Is Nothing Then
            Dim lastDotPos As Integer
            Dim typeName As String
            Dim memberName As String
            Dim crefTarget As String
            Dim remainder As String = Nothing
            Dim declaration As String = Me.GetOneLineDeclaration()
            Dim implementsPos As Integer = StringHelper.IndexOfOutsideQuotes(declaration, " Implements ", 1) - 1
            ' A 0 from the search becomes -1 here and means there is no Implements clause. That
            ' empty result is not cached, so such events parse their declaration again on each
            ' call.
            If implementsPos = -1 Then
                Return all
            End If
            ' The +1 restores the returned position. Read as 1-based, a hit at 10 begins at index
            ' 9, so Substring(21) starts right after the 12 characters of " Implements ".
            implementsPos += 1
            declaration = declaration.Substring(implementsPos + 11)
            ' The rest of the line is split into the implemented names, giving one reference per
            ' name.
            Dim names() As String = TypeReference.SplitTypeList(declaration)
            For Each implementedName As String In names
                implementedName = implementedName.Trim()
                ' remainder comes back as "-" when the name could not be resolved. Otherwise it
                ' replaces the label, while crefTarget becomes the cref target.
                crefTarget = Me.Repository._fileRegistry.Item(Me.ContainingItem).ResolveTypeName(implementedName, Me, remainder)
                If remainder <> "-" Then
                    implementedName = remainder
                Else
                    ' Fallback: split at the last dot, resolve only the type part, and rejoin it
                    ' with the member name. If that also fails, crefTarget keeps the first call's
                    ' result and the label stays as written.
                    typeName = implementedName
                    memberName = implementedName
                    ' For "IFoo.Changed", typeName becomes "IFoo" and memberName becomes
                    ' "Changed". A name with no dot keeps the whole text in both.
                    lastDotPos = typeName.LastIndexOf("."c)
                    If lastDotPos >= 0 Then
                        typeName = typeName.Substring(0, lastDotPos)
                        memberName = memberName.Substring(lastDotPos + 1)
                    End If
                    typeName = Me.Repository._fileRegistry.Item(Me.ContainingItem).ResolveTypeName(typeName, Me, remainder)
                    If remainder <> "-" Then
                        crefTarget = typeName + "." + memberName
                    End If
                End If
                Dim reference As New DocReference(Me.Repository)
                reference.Label = implementedName
                ' The "E:" prefix from CrefPrefix marks the target as an event in documentation
                ' IDs.
                reference.CrefName = Me.CrefPrefix + crefTarget
                all.Add(reference)
            Next
            Me._implements = all
            Return all
        Else
            Return Me._implements
        End If
    End Function

    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            Try
                If Me._attributes Is Nothing Then
                    Me._attributes = AttributeInfo.ReadAttributes(Me.RealMemberAttributes)
                End If
                Return Me._attributes
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Try
                ' A read that throws counts as not shared. Once the field holds False, the answer
                ' is returned without another DTE call.
                If Me._isShared = TriState.True Then
                    Dim b As Boolean = False
                    Try
                        b = CType(Me.MemberElement, CodeEvent).IsShared
                    Catch
                    End Try
                    Me._isShared = CType(CInt(b), TriState)
                End If
                Return Me._isShared <> TriState.False
            Catch
                Return False
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property CrefPrefix() As String
        Get
            ' Documentation ID prefix for events, prepended to the cref names built in
            ' GetImplements.
            Return "E:"
        End Get
    End Property

    Friend ReadOnly Property CodeEventElement() As CodeEvent
        Get
            Try
                ' Gives Nothing instead of throwing when the member element is not a CodeEvent.
                Return CType(Me.MemberElement, CodeEvent)
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Type, attributes and parent are read through these overridable properties, and each returns
    ''' Nothing when the element is not a CodeEvent. ReturnTypeParameter, Attributes,
    ''' GetParentElement and GetTypesOfReturnAndArgs use them.
    ''' </summary>
    Protected Overridable ReadOnly Property RealMemberType() As CodeTypeRef
        Get
            Try
                Return CType(Me.MemberElement, CodeEvent).Type
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Overridable ReadOnly Property RealMemberAttributes() As CodeElements
        Get
            Try
                Return CType(Me.MemberElement, CodeEvent).Attributes
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Overridable ReadOnly Property RealMemberParent() As Object
        Get
            Try
                Return CType(Me.MemberElement, CodeEvent).Parent
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Overridable ReadOnly Property RealMemberParameters() As CodeElements
        Get
            Try
                ' Always Nothing here. GetParamCollection takes parameters from the delegate type
                ' or from the declaration text instead.
                Return Nothing
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
        Get
            Try
                ' The namespace is read from the parent type and cached. When the parent is not a
                ' code type the field stays Nothing and the check repeats on the next read. A
                ' Nothing parent makes IsCodeType throw, and the Catch turns that into Nothing.
                If Me._namespace Is Nothing Then
                    Dim parentElement As CodeElement = Me.GetParentElement()
                    If parentElement.IsCodeType Then
                        Me._namespace = (CType(parentElement, CodeType)).Namespace
                    End If
                End If
                Return Me._namespace
            Catch
            End Try
            Return Nothing
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
        Get
            ' A Default access from DTE, or a failed read, is replaced by GetDefaultAccessibility
            ' before it is cached.
            If Me._accessibility = vsCMAccess.vsCMAccessAssemblyOrFamily Then
                Dim access As vsCMAccess
                Try
                    access = CType(Me.MemberElement, CodeEvent).Access
                Catch
                    access = vsCMAccess.vsCMAccessDefault
                End Try
                If access <> vsCMAccess.vsCMAccessDefault Then
                    Me._accessibility = access
                Else
                    Me._accessibility = Me.GetDefaultAccessibility()
                End If
            End If
            Return Me._accessibility
        End Get
    End Property

#End Region ' Base class overrides

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
    End Sub

#Region " Private methods "

    Friend Function GetParentElement() As CodeElement
        ' A parent that comes back as Nothing is stored as Nothing, so the lookup runs again on
        ' the next call.
        If Me._parentElement Is Nothing Then
            Try
                ' The member element is stored first so that, if both parent reads below throw,
                ' the element itself stands in as the parent.
                Me._parentElement = Me.MemberElement
                ' Single variable mode
                Me._parentElement = CType(Me.RealMemberParent, CodeElement)
            Catch
                ' Reached when the parent cannot be cast to CodeElement. It is then read as a
                ' CodeElements collection, and that collection's own Parent is used.
                Try
                    ' Multi variables mode
                    Me._parentElement = CType(CType(Me.RealMemberParent, CodeElements).Parent, CodeElement)
                Catch
                End Try
            End Try
        End If
        Return Me._parentElement
    End Function

#End Region ' Private methods

#Region " Inheritance "

    Protected Friend Overrides Function GetOverridenMember() As CodeMember2
        Dim baseMember As CodeMember2 = Nothing
        Try
            Dim parentElement As CodeElement = Me.GetParentElement()
            ' Only class and interface parents are searched. Any other kind, or an exception
            ' outside the inner Try blocks, returns Nothing.
            Select Case parentElement.Kind
                Case vsCMElement.vsCMElementClass
                    ' DTE's Bases collection is 1-based, so Item(1) is the first listed base. The
                    ' walk follows only that first base at each level.
                    Dim baseClass As CodeClass = CType(DirectCast(parentElement, CodeClass).Bases.Item(1), CodeClass)
                    While baseClass IsNot Nothing
                        Try
                            ' Looks up "BaseFullName.EventName" in the repository's event table. A
                            ' missing or failing lookup is skipped, and the walk moves up one
                            ' level.
                            Dim baseEvent As EventMember = CType(Me.Repository._events(TopicNameResolver.NormalizeElementNameRaw(baseClass.FullName + "." + Me.Name, Me.IsVisualBasic)), EventMember)
                            If baseEvent IsNot Nothing Then
                                baseMember = baseEvent
                                Exit While
                            End If
                        Catch
                        End Try
                        Try
                            ' The chain ends when a class has no readable first base.
                            baseClass = CType(baseClass.Bases.Item(1), CodeClass)
                        Catch
                            baseClass = Nothing
                        End Try
                    End While
                Case vsCMElement.vsCMElementInterface
                    ' Interfaces are walked the same way, following only the first base interface
                    ' at each level.
                    Dim baseInterface As CodeInterface = DirectCast(DirectCast(parentElement, CodeInterface).Bases.Item(1), CodeInterface)
                    Do While baseInterface IsNot Nothing
                        Try
                            Dim baseEvent As EventMember = CType(Me.Repository._events(TopicNameResolver.NormalizeElementNameRaw(baseInterface.FullName + "." + Me.Name, Me.IsVisualBasic)), EventMember)
                            If baseEvent IsNot Nothing Then
                                baseMember = baseEvent
                                Exit Do
                            End If
                        Catch
                        End Try
                        Try
                            baseInterface = DirectCast(baseInterface.Bases.Item(1), CodeInterface)
                        Catch
                            baseInterface = Nothing
                        End Try
                    Loop
            End Select
        Catch
        End Try
        Return baseMember
    End Function

    Protected Friend Overrides Function GetInheritedComment() As CommentInfo
        Dim comment As New CommentInfo
        Try
            ' Tries each implemented reference in order and stops at the first non-empty comment.
            ' An exception ends the loop and returns whatever comment was last produced.
            For Each reference As DocReference In Me.GetImplements()
                Dim typeName As String
                Dim memberName As String
                ' Without a resolved target, the cref is split at its last dot, so "A.B.Changed"
                ' gives type "A.B" and member "Changed".
                If reference.Target Is Nothing Then
                    typeName = reference.CrefName
                    memberName = reference.CrefName
                    Dim i As Integer = typeName.LastIndexOf("."c)
                    If i >= 0 Then
                        typeName = typeName.Substring(0, i)
                        memberName = memberName.Substring(i + 1)
                    End If
                    comment = Me.GetImplementedComment(typeName, memberName, Nothing)
                Else
                    comment = Me.GetImplementedComment(Nothing, Nothing, reference.Target)
                End If
                If Not comment.IsEmpty Then
                    Exit For
                End If
            Next
        Catch
        End Try
        Return comment
    End Function

    Private Function GetImplementedComment(ByVal typeName As String, ByVal memberName As String, ByVal member As CodeMember2) As CommentInfo
        Dim comment As New CommentInfo
        ' With only names given, the event is looked for in the first base of the named type. If
        ' it is absent there, the call recurses with that base's full name, climbing one level per
        ' call.
        If member Is Nothing Then
            Dim typeMember As CodeMember2 = Me.Repository.AllItems(TopicNameResolver.NormalizeElementName(typeName, Me.IsVisualBasic))
            Dim baseType As CodeType = Nothing
            Try
                baseType = CType(DirectCast(typeMember.MemberElement, CodeType).Bases.Item(1), CodeType)
            Catch
            End Try
            Dim baseEvent As EventMember = Nothing
            Try
                baseEvent = CType(Me.Repository._events(TopicNameResolver.NormalizeElementNameRaw(baseType.FullName + "." + memberName, Me.IsVisualBasic)), EventMember)
            Catch
            End Try
            If baseEvent Is Nothing Then
                ' There is no other stop. When a type has no readable base, baseType stays Nothing
                ' and reading FullName throws out of this method to the caller.
                comment = Me.GetImplementedComment(baseType.FullName, memberName, Nothing)
            Else
                comment = Me.GetImplementedComment(Nothing, Nothing, baseEvent)
            End If
            Return comment
        End If
        ' With a member given, its own comment is copied along with its cref key. An empty result
        ' falls back to that member's inherited comment, so the search chains through it.
        comment.XmlComment = member.CommentLines
        comment.Format = member.CommentFormat
        comment.Text = TopicNameResolver.GetCrefKey(member)
        If comment.IsEmpty Then
            comment = member.GetInheritedComment()
        End If
        Return comment
    End Function

#End Region ' Inheritance

#Region " Comment generation "

    Protected Friend Overrides Function GetCrefParamList() As String
        Dim builder As New StringBuilder
        Try
            ' An event whose type has no CodeType gets its parameters parsed from the one-line
            ' declaration; otherwise they come from the delegate type.
            If Me.CodeEventElement.Type.CodeType Is Nothing Then
                Try
                    Dim paramList As New MemberEntryCollection
                    Dim addComma As Boolean = False
                    paramList = ParamInfo.ParseParameters(Me.GetOneLineDeclaration(), Me)
                    If Not paramList.Count = 0 Then
                        builder.Append("(")

                        For Each param As ParamInfo In paramList
                            If addComma Then
                                builder.Append(",")
                            End If
                            Dim s = param.TypeRef.FullNameWithSuffix
                            ' Array suffixes are turned into documentation ID form. "Integer(,)"
                            ' becomes "Integer[,]", the first comma then gives "Integer[0:,]", and
                            ' every comma then gives "Integer[0:,0:]". A one-dimension "Integer()"
                            ' has no comma and ends as "Integer[]".
                            s = s.Replace("(", "[")
                            s = s.Replace(")", "]")
                            s = Replace(s, ",", "0:,", 1, 1)
                            s = s.Replace(",", ",0:")
                            builder.Append(s)

                            addComma = True
                        Next
                        builder.Append(")")
                    Else
                        ' A parameterless event returns an empty string rather than "()".
                        Return String.Empty
                    End If
                Catch
                End Try
                ' Skips the delegate path. If parsing failed, whatever the builder already holds
                ' is returned.
                GoTo exitLabel
            End If
            Dim appendComma As Boolean = False
            ' If the CodeType is not a delegate, the cast throws and the empty builder is
            ' returned.
            If CType(Me.CodeEventElement.Type.CodeType, CodeDelegate2).Parameters.Count <> 0 Then
                builder.Append("(")
                For Each parameterElement As CodeElement In CType(Me.CodeEventElement.Type.CodeType, CodeDelegate2).Parameters
                    Dim codeParameter As CodeParameter2 = CType(parameterElement, CodeParameter2)
                    If appendComma Then
                        builder.Append(",")
                    End If
                    builder.Append(Me.GetTypeRefFullName(codeParameter.Type, Me))
                    builder.Append(CodeMember2.GetParamTypeText(codeParameter, "[", "]"))
                    ' ByRef parameters get the "@" suffix used in documentation IDs.
                    If CodeMember2.IsByRefParameter(codeParameter) Then
                        builder.Append("@")
                    End If
                    appendComma = True
                Next parameterElement
                builder.Append(")")
            Else
                Return String.Empty
            End If
        Catch
        End Try
exitLabel:
        Return builder.ToString()
    End Function

    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        ' The list is cached after the first call whatever happened. An exception leaves an empty
        ' or partial list, which later calls return without trying again.
        If Me._paramCollection Is Nothing Then
            Dim paramList As New MemberEntryCollection
            Try
                ' Uses the same split as GetCrefParamList: declaration text when there is no
                ' CodeType, delegate parameters otherwise.
                If Me.CodeEventElement.Type.CodeType Is Nothing Then
                    Try
                        paramList = ParamInfo.ParseParameters(Me.GetOneLineDeclaration(), Me)
                        GoTo p1
                    Catch
                    End Try
                    GoTo p1
                End If
                For Each parameterElement As CodeElement In CType(Me.CodeEventElement.Type.CodeType, CodeDelegate2).Parameters
                    Dim param As New ParamInfo(CType(parameterElement, CodeParameter), Me)
                    paramList.Add(param)
                Next parameterElement
            Catch
            End Try
p1:
            Me._paramCollection = paramList
            Return paramList
        End If
        Return Me._paramCollection
    End Function

#End Region ' Comment generation

#Region " XML comment "

    Protected Friend Overrides Function GenerateXmlComment() As LineList
        Dim comment As LineList = Nothing
        Try
            ' Delegates to the user's event auto-comment settings; any exception yields Nothing.
            comment = Me.UserPreferences.eventAutoCommentSettings.GetComment(Me)
        Catch
        End Try
        Return comment
    End Function

    Protected Friend Overrides Function GetTypesOfReturnAndArgs() As EntryCollection
        Dim types As EntryCollection = Nothing
        Try
            types = New EntryCollection
            Dim stringType As String
            ' Each parameter is handled in its own Try, so one failure drops only that parameter's
            ' type.
            For Each param As ParamInfo In Me.GetParamCollection()
                Try
                    stringType = param.TypeRef.FullNameWithSuffix
                    ' InStr is 1-based. For "List(Of Integer)" it returns 5 and Left keeps "List",
                    ' and "Integer()" becomes "Integer".
                    Dim bracketPos As Integer = InStr(stringType, "(")
                    If bracketPos > 0 Then
                        stringType = Left(stringType, bracketPos - 1)
                    End If
                    stringType = Me.ResolveFullName(stringType)
                    ' Names that ResolveFullName cannot resolve come back as Nothing and are left
                    ' out.
                    If stringType IsNot Nothing Then
                        Dim reference As New DocReference(Me.Repository)
                        reference.CrefName = stringType
                        types.AddWithKey(reference, stringType)
                    End If
                Catch
                End Try
            Next
            Try
                ' The event's own delegate type is added after the parameters and is keyed by its
                ' resolved name, like them.
                stringType = Me.GetTypeName(Me.RealMemberType)
                stringType = Me.ResolveFullName(stringType)
                If stringType IsNot Nothing Then
                    Dim reference As New DocReference(Me.Repository)
                    reference.CrefName = stringType
                    types.AddWithKey(reference, stringType)
                End If
            Catch
            End Try
        Catch
        End Try
        Return types
    End Function

#End Region 'XML comment
#Region " Compile template "

    Protected Friend Overrides Function Compile(ByVal template As TemplateExpander) As String
        ' Basic macros are set on the expander before the event body template is read from it.
        Me.CompileBasicMacros(template)
        Return template.GetValue("vbdoc-event-body", False)
    End Function

#End Region 'Compile template

End Class
