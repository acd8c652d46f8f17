''' <summary>
''' Holds a piece of text together with the editor points at its start and end. The properties store
''' and return values as given, with the text starting empty, both points Nothing, and no check that
''' they agree.
''' </summary>
Friend Class SourceRange
  Private mValue As String = String.Empty
  Private MyStartPoint As EnvDTE.EditPoint = Nothing
  Private MyEndPoint As EnvDTE.EditPoint = Nothing

  Friend Property Text() As String
    Get
      Return mValue
    End Get
    Set(ByVal Value As String)
      mValue = Value
    End Set
  End Property

  Friend Property StartPoint() As EnvDTE.EditPoint
    Get
      Return MyStartPoint
    End Get
    Set(ByVal Value As EnvDTE.EditPoint)
      MyStartPoint = Value
    End Set
  End Property

  Friend Property EndPoint() As EnvDTE.EditPoint
    Get
      Return MyEndPoint
    End Get
    Set(ByVal Value As EnvDTE.EditPoint)
      MyEndPoint = Value
    End Set
  End Property
End Class
