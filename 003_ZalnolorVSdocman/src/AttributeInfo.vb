' Wraps attributes from the Visual Studio code model (EnvDTE `CodeAttribute2`) in plain objects,
' so callers read name, full name, value, start point and target without touching the code model
' again. `ReadAttributes` walks a `CodeElements` collection and builds one `AttributeInfo` per
' element through `FromCodeAttribute`. The setters for `Name`, `FullName` and `Value` are
' protected, so these fields are filled only by the factory or by a derived class.
Imports EnvDTE
Imports EnvDTE80

Friend Class AttributeInfo
  Private _name As String = String.Empty
  Public Property Name() As String
    Get
      Return _name
    End Get
    Protected Set(ByVal value As String)
      _name = value
    End Set
  End Property

  Private _fullName As String = String.Empty
  Public Property FullName() As String
    Get
      Return _fullName
    End Get
    Protected Set(ByVal value As String)
      _fullName = value
    End Set
  End Property

  Private _value As String
  Public Property Value() As String
    Get
      Return _value
    End Get
    Protected Set(ByVal value As String)
      _value = value
    End Set
  End Property

  Private _startPoint As TextPoint = Nothing
  Public Property StartPoint() As TextPoint
    Get
      Return _startPoint
    End Get
    Set(ByVal value As TextPoint)
      _startPoint = value
    End Set
  End Property

  Private _target As String = String.Empty
  Public Property Target() As String
    Get
      Return _target
    End Get
    Set(ByVal value As String)
      _target = value
    End Set
  End Property


  Protected Sub New()
  End Sub

  ''' <summary>
  ''' `FullName` can throw on the code attribute, and then the short `Name` is used instead. A
  ''' `Target` of Nothing becomes an empty string, so callers can compare it without a null check.
  ''' </summary>
  Public Shared Function FromCodeAttribute(ByVal codeAttribute As CodeAttribute2) As AttributeInfo
    Dim mdaAttrib As New AttributeInfo
    mdaAttrib.Name = codeAttribute.Name
    Try
      mdaAttrib.FullName = codeAttribute.FullName
    Catch
      mdaAttrib.FullName = codeAttribute.Name
    End Try
    mdaAttrib.Value = codeAttribute.Value
    mdaAttrib.StartPoint = codeAttribute.StartPoint
    mdaAttrib.Target = codeAttribute.Target
    If mdaAttrib.Target Is Nothing Then mdaAttrib.Target = String.Empty

    Return mdaAttrib
  End Function

  ''' <summary>
  ''' Null or empty input gives an empty list. If any element is not a `CodeAttribute2`, the whole
  ''' result is a new empty list, and attributes already collected are dropped.
  ''' </summary>
  Public Shared Function ReadAttributes(ByVal elements As CodeElements) As List(Of AttributeInfo)
    If Not elements Is Nothing AndAlso elements.Count <> 0 Then
      Dim listAttributes As List(Of AttributeInfo) = New List(Of AttributeInfo)
      For Each cde As CodeElement In elements
        If Not TypeOf cde Is CodeAttribute2 Then Return New List(Of AttributeInfo)
        listAttributes.Add(AttributeInfo.FromCodeAttribute(CType(cde, CodeAttribute2)))
      Next
      Return listAttributes
    End If
    Return New List(Of AttributeInfo)
  End Function

End Class
