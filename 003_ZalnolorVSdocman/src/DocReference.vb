' Represents one link from a documentation comment to its target, which may be a code-model
' member, a help topic, a reflected external member or literal text, and resolves that target
' lazily. The raw link text is stored through the CrefName setter. The first read of CrefName,
' whether direct or through Target, ResolvedLink or ResolvedId via EnsureResolved, looks the link
' up through TopicNameResolver and the repository. That read caches the name and fills Target,
' ResolvedLink and ResolvedId. Display properties then choose among Topic, Target, ExternalInfo
' and the raw text, in an order that differs from property to property. HelpSettings.AutoRefresh
' gates dead-link logging during resolution and is switched off around reads made only for display
' or copying.
Option Strict On
Option Explicit On

Imports EnvDTE
Imports VSLangProj
Imports EnvDTE80
Imports System.Text.RegularExpressions

Friend Class DocReference
   Private ReadOnly _repository As CommentRepository
   ''' <summary>
   ''' Set by the MemberInfo constructor and copied by Duplicate; when no code member is found it
   ''' supplies the summary and the cref id.
   ''' </summary>
   Private _externalInfo As ExternalMemberInfo = Nothing
   ''' <summary>
   ''' Filled only when resolution finds no code member, or by the Type constructor.
   ''' </summary>
   Private _resolvedLink As String = String.Empty
   Private _resolvedId As String = String.Empty
   ''' <summary>
   ''' An empty value means "not computed yet", so a label set explicitly always wins over the
   ''' derived display name.
   ''' </summary>
   Private _label As String = String.Empty
   Private _useRawText As Boolean = False
   Private _qualifier As String = String.Empty
   Private _ownerMember As CodeMember2 = Nothing
   Private _target As CodeMember2 = Nothing
   Private _topic As Topic2 = Nothing
   Private _parameterName As String = String.Empty
   Private _constantName As String = String.Empty
   Private _constantValue As String = String.Empty
   ''' <summary>
   ''' True while the CrefName getter runs, so EnsureResolved, reached again through the Target or
   ''' ResolvedLink getters inside resolution, does not re-enter it.
   ''' </summary>
   Private _isResolving As Boolean = False
   ''' <summary>
   ''' The link as written. A leading ^ or " makes it bypass cref resolution; otherwise it is
   ''' treated as a cref such as "T:Ns.Type" or as a bare name.
   ''' </summary>
   Private _rawLink As String = String.Empty
   ''' <summary>
   ''' Nothing means unresolved; any string, including "", is the cached result. The CrefName setter
   ''' resets it to Nothing.
   ''' </summary>
   Private _crefName As String = Nothing

   Friend ReadOnly Property Repository() As CommentRepository
      Get
         Return _repository
      End Get
   End Property

   Public ReadOnly Property ExternalInfo() As ExternalMemberInfo
      Get
         Return _externalInfo
      End Get
   End Property

   ''' <summary>
   ''' Reading forces resolution first. The private setter is used only by resolution and by the
   ''' Type constructor.
   ''' </summary>
   Friend Property ResolvedLink() As String
      Get
         EnsureResolved()
         Return _resolvedLink
      End Get
      Private Set(ByVal value As String)
         _resolvedLink = value
      End Set
   End Property

   Friend ReadOnly Property ResolvedId() As String
      Get
         EnsureResolved()
         Return _resolvedId
      End Get
   End Property

   ''' <summary>
   ''' Uses the target's summary, else the external member's summary, else empty. Exceptions are
   ''' swallowed and return whatever was set, normally empty.
   ''' </summary>
   Friend ReadOnly Property Description() As String
      Get
         Dim result As String = Nothing
         Try
            result = String.Empty
            If Target Is Nothing Then
               If Not ExternalInfo Is Nothing Then
                  result = ExternalInfo.Summary
               End If
               Return result
            End If
            result = Target.ReadSummary(Nothing)
         Catch
         End Try
         Return result
      End Get
   End Property

   ''' <summary>
   ''' Like Description, but takes the target's CommentText instead of ReadSummary.
   ''' </summary>
   Friend ReadOnly Property Summary2() As String
      Get
         Try
            If Target Is Nothing Then
               If Not ExternalInfo Is Nothing Then
                  Return ExternalInfo.Summary
               End If
            Else
               Return Target.CommentText
            End If
         Catch
         End Try
         Return String.Empty
      End Get
   End Property

   Friend Property Label() As String
      Get
         Dim oldQuiet As Boolean = HelpSettings.AutoRefresh
         Dim result As String = Nothing
         Try
            ' AutoRefresh is off while the name is derived, so resolution started from here never
            ' logs a dead link.
            If _label.Length = 0 Then
               oldQuiet = HelpSettings.AutoRefresh
               HelpSettings.AutoRefresh = False
               ' And does not short-circuit, so CrefName is read and resolved even when UseRawText
               ' is True. If the derived name is empty, _label stays empty and is derived again on
               ' the next read.
               If Not String.IsNullOrEmpty(CrefName) And Not UseRawText Then
                  _label = ResolveDisplayName()
               End If
               HelpSettings.AutoRefresh = oldQuiet
            End If
            result = _label
         Catch
            ' On failure the flag is restored and Nothing is returned, because result was not
            ' assigned yet.
            HelpSettings.AutoRefresh = oldQuiet
         End Try
         Return result
      End Get
      Set(ByVal value As String)
         _label = value
      End Set
   End Property

   Friend Property UseRawText() As Boolean
      Get
         Return _useRawText
      End Get
      Set(ByVal value As Boolean)
         _useRawText = value
      End Set
   End Property

   Friend Property Qualifier() As String
      Get
         Return _qualifier
      End Get
      Set(ByVal value As String)
         _qualifier = value
      End Set
   End Property

   Friend ReadOnly Property OwnerMember() As CodeMember2
      Get
         Return _ownerMember
      End Get
   End Property

   Friend Property Target() As CodeMember2
      Get
         Dim result As CodeMember2
         ' A known target is returned without touching resolution. Otherwise resolution runs once
         ' and may still leave Nothing.
         If Not _target Is Nothing Then
            result = _target
         Else
            EnsureResolved()
            result = _target
         End If
         Return result
      End Get
      Set(ByVal Value As CodeMember2)
         _target = Value
      End Set
   End Property

   Friend ReadOnly Property Topic() As Topic2
      Get
         Return _topic
      End Get
   End Property

   Friend ReadOnly Property PrefixStripped() As String
      Get
         Dim result As String = Nothing
         Try
            result = String.Empty
            ' Example: "^Intro" gives "Intro". Mid is 1-based, so position 2 drops only the marker
            ' character. Links without a marker give "".
            If Not _rawLink.StartsWith("""") And Not _rawLink.StartsWith("^") Then
               result = String.Empty
               Return result
            End If
            result = Mid(_rawLink, 2)
         Catch
         End Try
         Return result
      End Get
   End Property

   Friend Property ParameterName() As String
      Get
         Return _parameterName
      End Get
      Set(ByVal value As String)
         _parameterName = value
      End Set
   End Property

   Friend Property ConstantName() As String
      Get
         Return _constantName
      End Get
      Set(ByVal value As String)
         _constantName = value
      End Set
   End Property

   Friend Property ConstantValue() As String
      Get
         ' A topic's encoded link takes precedence over any stored constant value.
         If Not Topic Is Nothing Then
            Return Topic.EncodedLink
         End If
         Return _constantValue
      End Get
      Set(ByVal value As String)
         _constantValue = value
      End Set
   End Property

   Friend ReadOnly Property TopicLink() As String
      Get
         Dim result As String
         Try
            ' Without a topic, the target's SortOrder is used. With no target the access throws,
            ' and the result is "".
            If Not Topic Is Nothing Then
               result = Topic.EncodedLink
               Return result
            End If
            result = String.Empty
            result = Target.SortOrder
         Catch
            result = String.Empty
         End Try
         Return result
      End Get
   End Property

   ''' <summary>
   ''' Resolves once and caches. Text links lose their marker. A cref that matches a code member
   ''' yields the member's name (or the raw text when UseRawText is set). An unmatched cref yields
   ''' its text without the two-character prefix, plus an external link.
   ''' </summary>
   Friend Property CrefName() As String
      Get
         Dim resolvedMember As CodeMember2 = Nothing
         If Not _crefName Is Nothing Then
            Return _crefName
         End If
         _isResolving = True
         Try
            If _target Is Nothing Then
               If Not _rawLink.StartsWith("""") AndAlso Not _rawLink.StartsWith("^") Then
                  Dim linkId As String
                  ' ResolveCrefId supplies the name, and through resolvedMember any code member it
                  ' found.
                  Dim crefId As String = TypeReference.ToDocumentationId(_rawLink)
                  _crefName = TopicNameResolver.ResolveCrefId(Repository, OwnerMember, crefId, resolvedMember)
                  If Not UseRawText AndAlso Not resolvedMember Is Nothing Then
                     _crefName = resolvedMember.Name
                  End If
                  ' The setter only stores the field, so assigning here does not recurse.
                  Target = resolvedMember
                  If resolvedMember Is Nothing Then
                     If ExternalInfo Is Nothing Then
                        linkId = crefId
                     Else
                        linkId = ExternalInfo.CrefId
                     End If
                     If Not OwnerMember Is Nothing Then
                        ' The owner's file resolver can rewrite the id in the owner's context
                        ' before the link is formatted.
                        Dim resolver As IPathResolver = Repository._fileRegistry(OwnerMember.ContainingItem)
                        Dim includePath As String = ""
                        linkId = resolver.ResolveFieldTypeName(linkId, OwnerMember, includePath)
                     End If
                     ResolvedLink = Repository.MemberResolverInstance.FormatDocId(linkId, TopicNameResolver.LinkStyle.Literal)
                     ' Reading ResolvedLink here does not re-enter resolution because _isResolving
                     ' is set.
                     If ResolvedLink.Length = 0 Then
                        ' A dead link is logged only when the owner is known and AutoRefresh is
                        ' on. Label, ResolveDisplayName and Duplicate switch it off, so their
                        ' reads never log.
                        If Not (OwnerMember Is Nothing) And HelpSettings.AutoRefresh Then
                           HelpSettings.Logger.WriteProfile("The dead link '" & _rawLink & "' was found in '" & OwnerMember.UniqueCrefId & "' member.", OwnerMember)
                        End If
                     Else
                        _resolvedId = TopicNameResolver.LookupMsdnLink(linkId)
                     End If
                     Try
                        ' "T:Ns.Foo" becomes "Ns.Foo". A one-character raw link makes Chars(1)
                        ' throw, which is caught, and the whole text is kept.
                        If _rawLink.Chars(1) = ":"c Then
                           _crefName = _rawLink.Substring(2)
                        Else
                           _crefName = _rawLink
                        End If
                     Catch
                        _crefName = _rawLink
                     End Try
                  End If
               Else
                  ' Example: "\"Intro" or "^Intro" gives "Intro".
                  _crefName = Mid(_rawLink, 2)
               End If
            ElseIf UseRawText Then
               _crefName = _rawLink
            Else
               _crefName = Target.Name
            End If
         Catch
            ' Whatever name was computed is kept, otherwise "". Either way the cache is no longer
            ' Nothing, so resolution is not retried until the setter runs again.
            If _crefName Is Nothing Then
               _crefName = ""
            End If
         End Try
         ' Reached even after a failure, because the Catch swallows the exception.
         _isResolving = False
         Return _crefName
      End Get
      Set(ByVal value As String)
         ' Storing new text only clears the cache; resolution waits for the next read.
         _rawLink = value
         _crefName = Nothing
      End Set
   End Property

   Friend ReadOnly Property QualifiedName() As String
      Get
         Dim result As String
         Try
            ' Without a topic, the target's full name is used. If that throws (for example with no
            ' target), marker links fall back to their stripped text.
            If Not Topic Is Nothing Then
               result = Topic.FullName
               Return result
            End If
            result = String.Empty
            result = Target.FullName
         Catch
            If _rawLink.StartsWith("""") Or _rawLink.StartsWith("^") Then
               result = CrefName
            Else
               result = String.Empty
            End If
         End Try
         Return result
      End Get
   End Property

   Friend ReadOnly Property EncodedLink() As String
      Get
         Dim result As String = String.Empty
         Try
            ' Topic first, then target, then marker text. The marker string is appended for
            ' overload links so a later step can recognise them.
            If Not Topic Is Nothing Then
               result = Topic.EncodedLink
               Return result
            End If
            If Not Target Is Nothing Then
               result = Target.EncodedLink
               If LinkPrefix = "O:" OrElse LinkPrefix = "Overload:" Then
                  result &= "$OVERLOAD-SUFFIX$"
               End If
               Return result
            End If
            If _rawLink.StartsWith("^") OrElse _rawLink.StartsWith("""") Then
               result = CrefName
            End If
         Catch
         End Try
         Return result
      End Get
   End Property

   Friend ReadOnly Property LinkPrefix() As String
      Get
         ' "T:Ns.Foo" gives "T:". "Overload:Ns.Foo" has 'v' as its second character, so the second
         ' check is what catches it. Anything else gives "".
         If _rawLink.Length >= 2 AndAlso _rawLink.Chars(1) = ":"c Then
            Return _rawLink.Substring(0, 2)
         End If
         If _rawLink.StartsWith("Overload:") Then
            Return "Overload:"
         End If
         Return String.Empty
      End Get
   End Property

   Friend ReadOnly Property UniqueCrefId() As String
      Get
         ' Overload links use the parameterless id with an "Overload:" prefix so that every
         ' overload shares one key.
         If Not Target Is Nothing Then
            If LinkPrefix <> "O:" AndAlso LinkPrefix <> "Overload:" Then
               Return TopicNameResolver.GetCrefKey(Target)
            End If
            Return "Overload:" & Target.UniqueCrefIdParameterless
         End If
         If Not Topic Is Nothing Then
            Return Topic.Id
         End If
         ' The external member's id is the overload form when IsOverloaded is set.
         If ExternalInfo Is Nothing Then
            Return String.Empty
         End If
         Return ExternalInfo.CrefId
      End Get
   End Property

   Friend ReadOnly Property IsTypeItem() As Boolean
      Get
         ' True only for operator targets. With no target the getter ends without a Return and
         ' gives False.
         If Not Target Is Nothing Then
            Return TypeOf Target Is OperatorMember Or TypeOf Target Is OperatorMethod
         End If
      End Get
   End Property

   Public ReadOnly Property ToStringAsReference() As String
      Get
         Dim result As String
         ' Example: raw "^Intro" with label "Start" gives "^Intro [Start]". A quoted link is also
         ' written back with ^.
         If PrefixStripped.Length <> 0 Then
            result = "^" & CrefName
         Else
            result = CrefName
         End If
         If Label.Length <> 0 Then
            result = result & " [" & Label & "]"
         End If
         Return result
      End Get
   End Property

   Public ReadOnly Property ToStringAsInteresting() As String
      Get
         Dim result As String = CrefName
         ' The qualifier holds a topic's encoded link or an external member's declaring type name.
         If Qualifier.Length <> 0 Then result &= " " & Qualifier
         Return result
      End Get
   End Property

   ''' <summary>
   ''' Creates a bare reference with no link; Duplicate fills it field by field.
   ''' </summary>
   Public Sub New(ByVal repository As CommentRepository)
      MyBase.New()
      _repository = repository
   End Sub

   ''' <summary>
   ''' No raw link is stored, so CrefName later comes from the target's name.
   ''' </summary>
   Public Sub New(ByVal target As CodeMember2, ByVal ownerCm As CodeMember2)
      MyBase.New()
      Me.Target = target
      _repository = target.Repository
      _ownerMember = ownerCm
   End Sub

   Public Sub New(ByVal target As CodeMember2, ByVal label As String, ByVal ownerCm As CodeMember2)
      MyBase.New()
      Me.Target = target
      Me.Label = label
      _repository = target.Repository
      _ownerMember = ownerCm
   End Sub

   Public Sub New(ByVal topic As Topic2, ByVal repository As CommentRepository, ByVal ownerCm As CodeMember2)
      MyBase.New()
      _ownerMember = ownerCm
      ' A topic backed by code is treated like a code reference, and _topic stays Nothing.
      If topic.HasCodeModel Then
         Me.Target = topic.CodeModel
      Else
         If Not topic.IsNamespacePlaceholder Then
            Me.CrefName = topic.Id
            ' Assigning the cache right after the setter cleared it marks the reference as
            ' resolved, so a topic id never goes through cref resolution.
            _crefName = topic.Id
         Else
            Me.CrefName = String.Empty
            _crefName = String.Empty
         End If
         Me.Label = topic.Title
         _topic = topic
         Me.Qualifier = topic.EncodedLink
      End If
      _repository = repository
   End Sub

   ''' <summary>
   ''' A parameter reference carries no cref, so its CrefName resolves from an empty raw link.
   ''' </summary>
   Public Sub New(ByVal parameterName As String, ByVal label As String, _
                     ByVal repository As CommentRepository, ByVal ownerCm As CodeMember2)
      MyBase.New()
      Me.ParameterName = parameterName
      Me.Label = label
      _repository = repository
      _ownerMember = ownerCm
   End Sub

   Public Sub New(ByVal parameterName As String, ByVal constantName As String, _
         ByVal constantValue As String, ByVal label As String, _
         ByVal repository As CommentRepository, ByVal ownerCm As CodeMember2)
      MyBase.New()
      Me.ParameterName = parameterName
      Me.ConstantName = constantName
      Me.ConstantValue = constantValue
      Me.Label = label
      _repository = repository
      _ownerMember = ownerCm
   End Sub

   ''' <summary>
   ''' Builds a reference to a reflected type, labelled with its generic parameter names.
   ''' </summary>
   Public Sub New(ByVal typ As Type, ByVal repository As CommentRepository, ByVal ownerCm As CodeMember2)
      MyBase.New()
      _repository = repository
      _ownerMember = ownerCm

      CrefName = "T:" + typ.FullName
      ' Example: "T:System.Collections.Generic.List`1" gives the label
      ' "T:System.Collections.Generic.List<T>", with the prefix kept.
      Dim name As String = CreateTypeName(CrefName, typ)
      Me.Label = name

      ' Reading ResolvedLink runs full resolution first, so this fallback applies only when
      ' resolution produced no link.
      If ResolvedLink Is Nothing OrElse ResolvedLink.Length = 0 Then
         ' "T:" is added again because CrefName loses its two-character prefix when no code member
         ' matches.
         ResolvedLink = TopicNameResolver.ResolveLinkTarget("T:" & CrefName, TopicNameResolver.LinkStyle.Literal)
      End If
      _resolvedId = TopicNameResolver.LookupMsdnLink(CrefName)
   End Sub

   ''' <summary>
   ''' Builds a reference to a reflected member of an external type; the caller provides its summary
   ''' and full cref.
   ''' </summary>
   Public Sub New(ByVal externalMember As System.Reflection.MemberInfo, ByVal summary As String, ByVal cref As String, ByVal repository As CommentRepository, ByVal ownerCm As CodeMember2)
      MyBase.New()
      _repository = repository
      _ownerMember = ownerCm

      Dim pref As String
      ' Fields, nested types and any other member kinds get no prefix.
      Select Case externalMember.MemberType
         Case System.Reflection.MemberTypes.Constructor, System.Reflection.MemberTypes.Method
            pref = "M:"
         Case System.Reflection.MemberTypes.Event
            pref = "E:"
         Case System.Reflection.MemberTypes.Property
            pref = "P:"
         Case Else
            pref = String.Empty
      End Select

      ' Example: the ToString method of System.Object gives "M:System.Object.ToString".
      CrefName = pref + externalMember.DeclaringType.FullName + "." + externalMember.Name
      Me.Label = externalMember.Name
      Me.Qualifier = CreateTypeName(externalMember.DeclaringType.FullName, externalMember.DeclaringType)
      _externalInfo = New ExternalMemberInfo(externalMember, summary, cref)
   End Sub

   ''' <summary>
   ''' Replaces the backtick arity suffix with the parameter list. Example: "List`1" with List(Of T)
   ''' gives "List&lt;T&gt;". Non-generic names are returned unchanged.
   ''' </summary>
   Private Function CreateTypeName(ByVal typeN As String, ByVal typ As Type) As String
      Dim result As String = typeN
      Dim genericParams As String = SerializeGenericParams(typ)
      If genericParams.Length > 0 Then
         Dim signIndex As Integer = result.IndexOf("`"c)
         If signIndex >= 0 Then result = result.Substring(0, signIndex)
         result &= genericParams
      End If
      Return result
   End Function

   Private Function SerializeGenericParams(ByVal type As Type) As String
      Dim result As String = String.Empty
      ' Using the generic definition lists parameter names, not concrete arguments: List(Of
      ' Integer) gives "<T>".
      If type.IsGenericType Or type.IsGenericTypeDefinition Then
         Dim definition As Type = type.GetGenericTypeDefinition
         If definition IsNot Nothing Then type = definition
         result = "<"
         Dim isFirst As Boolean = True
         For Each param As Type In type.GetGenericArguments
            If Not isFirst Then result &= ", "
            result &= param.Name
            isFirst = False
         Next
         result &= ">"
      End If
      Return result
   End Function

   ''' <summary>
   ''' Copies the reference with AutoRefresh off, so reads made while copying do not log dead links.
   ''' </summary>
   Friend Function Duplicate() As DocReference
      Dim oldQuiet As Boolean = HelpSettings.AutoRefresh
      Dim result As DocReference = Nothing
      Try
         HelpSettings.AutoRefresh = False
         result = New DocReference(Repository)
         ' Fields are read directly where possible, so the copy step itself does not start
         ' resolution or derive a label.
         result.Target = _target
         result.Qualifier = Qualifier
         result._ownerMember = OwnerMember
         result.ConstantName = ConstantName
         result.ConstantValue = ConstantValue

         result.Label = _label

         ' Without external info, the resolved CrefName, not the original text, becomes the copy's
         ' raw link.
         If Not ExternalInfo Is Nothing Then
            result._rawLink = _rawLink
            result._crefName = _crefName
         Else
            result._rawLink = CrefName
            result._crefName = _crefName
         End If
         result.ParameterName = ParameterName

         ' Reading through the properties makes sure the original has resolved before its links
         ' are copied.
         result._resolvedLink = ResolvedLink
         result._resolvedId = ResolvedId
         ' The external info object is shared, not cloned. GetAllOverloadedList clones it when the
         ' copy needs its own.
         result._externalInfo = ExternalInfo

         HelpSettings.AutoRefresh = oldQuiet
      Catch
         ' On failure the flag is restored and a partial copy is returned, or Nothing if the
         ' failure came before creation.
         HelpSettings.AutoRefresh = oldQuiet
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Reading CrefName resolves the reference as a side effect. The guard skips this when it is
   ''' already resolved or resolution is in progress.
   ''' </summary>
   Private Sub EnsureResolved()
      If _crefName Is Nothing AndAlso Not _isResolving Then
         Dim encodedCrefId As String = CrefName
      End If
   End Sub

   ''' <summary>
   ''' Derives the label from brace generics, the target, the external type or a repository type
   ''' lookup, in that order. If all of these are empty, it falls back to the last segment of
   ''' CrefName.
   ''' </summary>
   Friend Function ResolveDisplayName() As String
      Dim result As String = ""
      If Not String.IsNullOrEmpty(CrefName) Then
         Dim oldQuiet As Boolean = HelpSettings.AutoRefresh
         HelpSettings.AutoRefresh = False

         ' Example: "List{T}" becomes "List<T>" before the generic name is normalised.
         If PrefixStripped.Length = 0 AndAlso _rawLink.Contains("{") Then
            result = _rawLink.Replace("{", "<")
            result = result.Replace("}", ">")
            result = CodeTypeRefInfo.NormalizeGenericName(result)

         ElseIf Target Is Nothing Then
            If Not ExternalInfo Is Nothing Then
               ' External members that are not types give nothing here and so reach the fallback.
               If TypeOf ExternalInfo.MemInfo Is System.Type Then
                  Dim typeMember As System.Type = CType(ExternalInfo.MemInfo, System.Type)
                  result = CreateTypeName(typeMember.Name, typeMember)
               End If
            Else
               Dim typ As System.Type
               Try
                  ' A missing or unusable type is caught, leaving the fallback to supply the name.
                  typ = Repository.MemberResolverInstance.AllTypes(CrefName)
                  result = CreateTypeName(typ.Name, typ)
               Catch
               End Try
            End If
         Else
            result = Target.Name
            result = TopicNameResolver.ConvertVbGenericSyntax(result, Target.IsVisualBasic)
         End If

         ' Example: "System.Collections.Generic.List`1" is cut at the backtick and then after the
         ' last dot, giving "List".
         If result.Length = 0 Then
            result = CrefName
            Dim bra As Integer = result.IndexOf("`"c)
            If bra >= 0 Then
               result = result.Substring(0, bra)
            End If
            bra = result.LastIndexOf("."c)
            If bra >= 0 Then
               result = result.Substring(bra + 1)
            End If
         End If
         HelpSettings.AutoRefresh = oldQuiet
      End If
      Return result
   End Function

   ''' <summary>
   ''' Copies the 1-based collection into an array, sorts it by label and rebuilds a new collection.
   ''' The input is left unchanged.
   ''' </summary>
   Friend Shared Function SortByLabel(ByVal mems As EntryCollection) As EntryCollection
      Dim result As New EntryCollection
      Try
         Dim cnt As Integer = mems.Count
         If cnt = 0 Then Return result
         Dim arr(cnt - 1) As DocReference
         Dim i As Integer

         For i = 0 To cnt - 1
            arr(i) = mems(i + 1)
         Next

         ' Array.Sort is not stable, so entries with equal labels may change order.
         Array.Sort(arr, New DocReference.LabelComparer)

         For i = 0 To cnt - 1
            result.Add(arr(i))
         Next
      Catch
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Sorting reads CrefName on every entry, which resolves any entry not yet resolved.
   ''' </summary>
   Friend Shared Function SortByCrefName(ByVal mems As EntryCollection) As EntryCollection
      Dim result As New EntryCollection
      Try
         Dim cnt As Integer = mems.Count
         If cnt = 0 Then Return result
         Dim arr(cnt - 1) As DocReference
         Dim i As Integer

         For i = 0 To cnt - 1
            arr(i) = mems(i + 1)
         Next

         Array.Sort(arr, New DocReference.CrefNameComparer)

         For i = 0 To cnt - 1
            result.Add(arr(i))
         Next
      Catch
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Sorts numerically by ConstantValue, so "9" comes before "10".
   ''' </summary>
   Friend Shared Function SortByValue(ByVal mems As EntryCollection) As EntryCollection
      Dim result As New EntryCollection
      Try
         Dim cnt As Integer = mems.Count
         If cnt = 0 Then Return result
         Dim arr(cnt - 1) As DocReference
         Dim i As Integer

         For i = 0 To cnt - 1
            arr(i) = mems(i + 1)
         Next

         Array.Sort(arr, New DocReference.ValueComparer)

         For i = 0 To cnt - 1
            result.Add(arr(i))
         Next
      Catch
      End Try
      Return result
   End Function

   ''' <summary>
   ''' Holds reflection data for an external member: access level, shared flag, obsolete message,
   ''' short names and overload ids derived from its cref.
   ''' </summary>
   Public Class ExternalMemberInfo
      Inherits Object

      Private _ExternalMember As System.Reflection.MemberInfo
      Private _shortNameWithParams As String = String.Empty
      ''' <summary>
      ''' Matches a dotted name and captures its last segment, turning "System.String" into
      ''' "String".
      ''' </summary>
      Private ReadOnly abbrRegex As New Regex("[A-Za-z0-9\._]+\.(?<short_name>[A-Za-z0-9_]+)", RegexOptions.Compiled)
      ''' <summary>
      ''' Nothing means not computed yet; the getter fills and caches it.
      ''' </summary>
      Private _shortNameWithShortParams As String = Nothing
      Private _overloadedCrefId As String = Nothing
      Private _crefId As String
      Private _overloaded As EntryCollection = New EntryCollection
      ''' <summary>
      ''' When set, CrefId returns the "Overload:" form instead of the exact member id.
      ''' </summary>
      Private _isOverloaded As Boolean = False
      Private _accessibility As EnvDTE.vsCMAccess
      Private _cleanSummary As String = String.Empty
      Private _isShared As Boolean
      Private _obsolete As String = String.Empty

      ''' <summary>
      ''' Used only by Clone, which sets every field itself and skips the attribute lookup.
      ''' </summary>
      Private Sub New()
      End Sub

      Public Sub New(ByVal member As System.Reflection.MemberInfo, ByVal summary As String, ByVal cref As String)
         ' Only the first non-inherited ObsoleteAttribute is read.
         Dim attributes() As Object = member.GetCustomAttributes(GetType(ObsoleteAttribute), False)
         If attributes.Length > 0 Then
            _obsolete = CType(attributes(0), ObsoleteAttribute).Message
         End If

         _ExternalMember = member
         _cleanSummary = summary
         _crefId = cref
         ' Skips the two-character prefix, the declaring type name and the dot. Example:
         ' "M:System.String.Format(System.String)" gives "Format(System.String)".
         _shortNameWithParams = cref.Substring(2 + member.DeclaringType.FullName.Length + 1)
         ' Removes the @ marks that documentation ids use for by-reference parameters.
         _shortNameWithParams = _shortNameWithParams.Replace("@", String.Empty)

         If TypeOf member Is System.Reflection.MethodInfo Then
            SolveAccessibility(CType(member, System.Reflection.MethodInfo))
         ElseIf TypeOf member Is System.Reflection.PropertyInfo Then
            SolveAccessibility(CType(member, System.Reflection.PropertyInfo))
         ElseIf TypeOf member Is System.Reflection.EventInfo Then
            SolveAccessibility(CType(member, System.Reflection.EventInfo))
         End If
      End Sub

      Private Sub SolveAccessibility(ByVal methodInfo As System.Reflection.MethodInfo)
         Const TRUE_VAL As Boolean = True

         ' Visibility is checked from widest to narrowest.
         _isShared = methodInfo.IsStatic

         If TRUE_VAL = methodInfo.IsPublic Then
            _accessibility = vsCMAccess.vsCMAccessPublic
         ElseIf TRUE_VAL = methodInfo.IsFamily Then
            _accessibility = vsCMAccess.vsCMAccessProtected
         ElseIf TRUE_VAL = methodInfo.IsFamilyOrAssembly Then
            _accessibility = vsCMAccess.vsCMAccessProjectOrProtected
         ElseIf TRUE_VAL = methodInfo.IsAssembly Then
            _accessibility = vsCMAccess.vsCMAccessProject
         Else
            ' FamilyAndAssembly and Private both end up here.
            _accessibility = vsCMAccess.vsCMAccessPrivate
         End If
      End Sub

      Private Sub SolveAccessibility(ByVal propertyInfo As System.Reflection.PropertyInfo)
         ' The getter decides the access level. The setter is used only when no getter is found.
         ' Public accessors are tried first, then non-public ones.
         Dim methodInfo As System.Reflection.MethodInfo = propertyInfo.GetGetMethod
         If methodInfo Is Nothing Then
            methodInfo = propertyInfo.GetSetMethod()
         End If
         If methodInfo Is Nothing Then
            methodInfo = propertyInfo.GetGetMethod(True)
            If methodInfo Is Nothing Then methodInfo = propertyInfo.GetSetMethod(True)
         End If
         SolveAccessibility(methodInfo)
      End Sub

      Private Sub SolveAccessibility(ByVal eventInfo As System.Reflection.EventInfo)
         ' The add accessor decides the event's access, including non-public ones.
         Dim methodInfo As System.Reflection.MethodInfo = eventInfo.GetAddMethod(True)
         SolveAccessibility(methodInfo)
      End Sub

      Public ReadOnly Property MemInfo() As System.Reflection.MemberInfo
         Get
            Return _ExternalMember
         End Get
      End Property

      Public ReadOnly Property ShortNameWithParams() As String
         Get
            Return _shortNameWithParams
         End Get
      End Property

      Public ReadOnly Property ShortNameWithShortParams() As String
         Get
            ' Example: "Format(System.String,System.Object)" gives "Format(String,Object)".
            If _shortNameWithShortParams Is Nothing Then
               _shortNameWithShortParams = ShortNameWithParams
               _shortNameWithShortParams = abbrRegex.Replace(_shortNameWithShortParams, "${short_name}")
            End If
            Return _shortNameWithShortParams
         End Get
      End Property

      Private ReadOnly Property OverloadedCrefId() As String
         Get
            ' Example: "M:Ns.C.Foo``1(``0)" loses its prefix, its generic arity and its
            ' parameters, giving "Overload:Ns.C.Foo".
            If _overloadedCrefId Is Nothing Then
               _overloadedCrefId = _crefId
               Dim colPos As Integer = _overloadedCrefId.IndexOf(":"c)
               If colPos >= 0 Then _overloadedCrefId = _overloadedCrefId.Substring(colPos + 1)

               colPos = _overloadedCrefId.IndexOf("``")
               If colPos >= 0 Then _overloadedCrefId = _overloadedCrefId.Substring(0, colPos)

               colPos = _overloadedCrefId.IndexOf("("c)
               If colPos >= 0 Then _overloadedCrefId = _overloadedCrefId.Substring(0, colPos)

               _overloadedCrefId = "Overload:" & _overloadedCrefId
            End If
            Return _overloadedCrefId
         End Get
      End Property

      Public ReadOnly Property CrefId() As String
         Get
            If IsOverloaded Then
               Return OverloadedCrefId
            Else
               Return _crefId
            End If
         End Get
      End Property

      Public Property OverloadedList() As EntryCollection
         Get
            Return _overloaded
         End Get
         Set(ByVal value As EntryCollection)
            _overloaded = value
         End Set
      End Property

      ''' <summary>
      ''' Returns the stored overloads plus the member itself, added as a non-overloaded copy keyed
      ''' by its short name with parameters. If the stored list is empty, an empty clone is returned
      ''' without the member.
      ''' </summary>
      Public Function GetAllOverloadedList(ByVal memberItself As DocReference) As EntryCollection
         Dim result As EntryCollection = OverloadedList.Clone()
         If result.Count > 0 Then
            memberItself = memberItself.Duplicate()
            ' The copy gets its own info, so clearing IsOverloaded does not change the original's
            ' CrefId.
            memberItself._externalInfo = memberItself.ExternalInfo.Clone()
            memberItself.ExternalInfo.IsOverloaded = False
            result.AddWithKey(memberItself, memberItself.ExternalInfo.ShortNameWithParams)
         End If
         Return result
      End Function

      ''' <summary>
      ''' A shallow copy: the overload collection is shared. Both cached names are computed on the
      ''' original before they are copied.
      ''' </summary>
      Public Function Clone() As ExternalMemberInfo
         Dim result As New ExternalMemberInfo
         result._accessibility = Accessibility
         result._crefId = _crefId
         result._isShared = IsShared
         result._ExternalMember = MemInfo
         result._cleanSummary = Summary
         result.IsOverloaded = IsOverloaded
         result._overloaded = OverloadedList
         result._overloadedCrefId = OverloadedCrefId
         result._shortNameWithParams = ShortNameWithParams
         result._shortNameWithShortParams = ShortNameWithShortParams
         result._obsolete = Obsolete
         Return result
      End Function

      Public Property IsOverloaded() As Boolean
         Get
            Return _isOverloaded
         End Get
         Set(ByVal value As Boolean)
            _isOverloaded = value
         End Set
      End Property

      Public Overridable ReadOnly Property Accessibility() As vsCMAccess
         Get
            Return _accessibility
         End Get
      End Property

      Public ReadOnly Property Summary() As String
         Get
            Return _cleanSummary
         End Get
      End Property

      Public ReadOnly Property IsShared() As Boolean
         Get
            Return _isShared
         End Get
      End Property

      Public ReadOnly Property Obsolete() As String
         Get
            Return _obsolete
         End Get
      End Property

   End Class

   ''' <summary>
   ''' Orders references by Label using binary comparison, so uppercase sorts before lowercase.
   ''' </summary>
   Friend Class LabelComparer
      Implements IComparer

      Public Sub New()
      End Sub

      Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
         Dim result As Integer
         Try
            result = 0
            Dim first As DocReference = CType(x, DocReference)
            Dim second As DocReference = CType(y, DocReference)
            result = StrComp(first.Label, second.Label, CompareMethod.Binary)
         Catch
         End Try
         Return result
      End Function
   End Class

   Friend Class CrefNameComparer
      Implements IComparer

      Public Sub New()
      End Sub

      ''' <summary>
      ''' Orders references by CrefName; each read may trigger resolution.
      ''' </summary>
      Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
         Dim result As Integer
         Try
            result = 0
            Dim first As DocReference = CType(x, DocReference)
            Dim second As DocReference = CType(y, DocReference)
            result = StrComp(first.CrefName, second.CrefName, CompareMethod.Binary)
         Catch
         End Try
         Return result
      End Function
   End Class

   Friend Class ValueComparer
      Implements IComparer

      Public Sub New()
      End Sub

      Friend Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
         Dim result As Integer
         Try
            result = 0
            Dim first As DocReference = CType(x, DocReference)
            Dim second As DocReference = CType(y, DocReference)
            ' Double.Parse follows the current culture. Any value that does not parse makes the
            ' pair compare as equal.
            Dim firstValue As Double = Double.Parse(first.ConstantValue)
            Dim secondValue As Double = Double.Parse(second.ConstantValue)
            result = firstValue.CompareTo(secondValue)
         Catch
            result = 0
         End Try
         Return result
      End Function
   End Class

End Class
