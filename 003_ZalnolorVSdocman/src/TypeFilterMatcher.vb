''' =================================================================================================
''' Class TypeFilterMatcher
''' Manages filters by full name, signature etc.
''' =================================================================================================
Friend Class TypeFilterMatcher
  Private _filters As FilterCollection
  Friend Property Filters() As FilterCollection
    Get
      Return _filters
    End Get
    Set(ByVal Value As FilterCollection)
      _filters = Value
    End Set
  End Property

  Public Sub New(ByVal filters As FilterCollection)
    Me.Filters = filters
  End Sub

  Friend Function Matches(ByVal info As CodeMember2) As Boolean
    Dim accepted As Boolean
    If Not (Filters Is Nothing) AndAlso Filters.Count <> 0 Then    ' only if there are filters
      Dim fm As RegexFilter
      Dim name As String
      Dim commentAndDeclaration As String
      Dim hasIncludeFilter As Boolean
      Dim includeMatched As Boolean
      name = Nothing
      commentAndDeclaration = Nothing
      includeMatched = False
      hasIncludeFilter = False

      For Each fm In Filters
        ' evaluate this filter member
        Select Case fm.InputFilter
          Case RegexFilter.InputKind.Fullname
            accepted = fm.Matches(info.FullName)

          Case RegexFilter.InputKind.Signature
            ' The declaration is built at most once per call and is shared with the
            ' SignatureAndComment case.
            If name Is Nothing Then
              If info.IsVisualBasic Then
                name = info.GetOneLineDeclarationSafe()
              Else
                name = info.GetOneLineDeclarationOrEmpty()
              End If
            End If
            accepted = fm.Matches(name)

          Case RegexFilter.InputKind.SignatureAndComment
            If commentAndDeclaration Is Nothing Then
              commentAndDeclaration = info.CommentLines.Join(vbCrLf)
              If name Is Nothing Then
                If Not info.IsVisualBasic Then
                  name = info.GetOneLineDeclarationOrEmpty()
                Else
                  name = info.GetOneLineDeclarationSafe()
                End If
              End If
              ' The combined text is the comment lines, CRLF, then the declaration. For example,
              ' comment "Adds x" and declaration "Sub Add()" give "Adds x" & vbCrLf & "Sub
              ' Add()". Patterns spanning both parts must allow for the line break.
              commentAndDeclaration = commentAndDeclaration & vbCrLf & name
            End If
            accepted = fm.Matches(commentAndDeclaration)
        End Select

        ' process the result
        If fm.IsInclude Then
          hasIncludeFilter = True
          If accepted Then includeMatched = True
        Else
          If accepted Then
            ' An exclude match overrides any include match, including one from an earlier
            ' filter, so the order of filters never changes the outcome.
            Return False    ' exclude regardless of subsequent filters
          End If
        End If
      Next

      If includeMatched Then     ' match to include found
        Return True
      End If
      ' At least one include filter existed, but none matched.
      If hasIncludeFilter Then      ' exclude members which are not included
        Return False
      End If
      Return True           ' no include filter specified - include all
    End If

    Return True             ' no filters specified - include all
  End Function

  ' This method tests whether the member is filtered from inheritance/expanded tree.
  ' For an external member we do not have the member itself,
  ' so we can only test its full name composed of the type name and the member name.
  Friend Function MatchesMember(ByVal reference As DocReference, ByVal info As CodeMember2) As Boolean
    ' A resolved target is tested with every filter kind.
    If reference.Target IsNot Nothing Then
      Return Matches(reference.Target)
    End If

    If reference.ExternalInfo IsNot Nothing Then
      If Not (Filters Is Nothing) AndAlso Filters.Count <> 0 Then    ' only if there are filters
        Dim includeMatched As Boolean = False
        Dim hasIncludeFilter As Boolean = False
        Dim accepted As Boolean

        For Each fm As RegexFilter In Filters
          ' evaluate this filter member, only full names are checked here
          If fm.InputFilter = RegexFilter.InputKind.Fullname Then
            ' For example, a type "N.C" and a member "Foo" give "N.C.Foo".
            Dim path As String = info.FullName & "." & reference.ExternalInfo.MemInfo.Name
            accepted = fm.Matches(path)

            ' process the result
            If fm.IsInclude Then
              hasIncludeFilter = True
              If accepted Then includeMatched = True
            ElseIf accepted Then
              Return False    ' exclude regardless of subsequent filters
            End If
          End If
        Next

        If Not includeMatched Then
          If Not hasIncludeFilter Then
            Return True
          End If
          Return False
        End If
        Return True
      End If
      Return True
    End If

    Return True
  End Function
End Class
