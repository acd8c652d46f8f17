'''
''' <summary>
''' This class represents a namespace inserted as a new element 
''' into an existing file.
''' </summary>
''' 
Friend Class StubCodeNamespace
    Implements EnvDTE.CodeElement
    Implements EnvDTE.CodeNamespace

    ''' <summary>
    ''' Set only in the constructor and returned by the DTE property.
    ''' </summary>
    Private _dte As EnvDTE.DTE
    ''' <summary>
    ''' Nothing means SetLanguage was not called, which makes Language ask the project instead.
    ''' </summary>
    Private _language As String = Nothing                       'language of the parent file
    ''' <summary>
    ''' Starts empty; FullName mirrors this value.
    ''' </summary>
    Private _name As String = ""                                'element name
    ''' <summary>
    ''' Set only through SetProjectItem and Nothing until then.
    ''' </summary>
    Private _projectItem As EnvDTE.ProjectItem

    ''' <summary>
    ''' Only the DTE is stored here; the name, project item and language are supplied afterwards
    ''' through Name, SetProjectItem and SetLanguage.
    ''' </summary>
    Public Sub New(ByVal dte As EnvDTE.DTE)

        _dte = dte

    End Sub

    ''' <summary>
    ''' A getter with no body returns the default of its type, which is Nothing here; the same holds
    ''' for the other empty getters and functions below that return object types.
    ''' </summary>
    Public ReadOnly Property Collection As EnvDTE.CodeElements Implements EnvDTE.CodeElement.Collection, EnvDTE.CodeNamespace.Collection
        Get

        End Get
    End Property

    ''' <summary>
    ''' Reads return Nothing and written values are discarded, so the stub keeps no comment text.
    ''' </summary>
    Public Property Comment As String Implements EnvDTE.CodeNamespace.Comment
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Like Comment, DocComment neither stores nor returns text.
    ''' </summary>
    Public Property DocComment As String Implements EnvDTE.CodeNamespace.DocComment
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.CodeElement.DTE, EnvDTE.CodeNamespace.DTE
        Get
            Return _dte
        End Get
    End Property

    ''' <summary>
    ''' The stub has no text position, so EndPoint and StartPoint return Nothing, and callers must
    ''' check for that before using them.
    ''' </summary>
    Public ReadOnly Property EndPoint As EnvDTE.TextPoint Implements EnvDTE.CodeElement.EndPoint, EnvDTE.CodeNamespace.EndPoint
        Get

        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for every extender name.
    ''' </summary>
    Public ReadOnly Property Extender(ByVal ExtenderName As String) As Object Implements EnvDTE.CodeElement.Extender, EnvDTE.CodeNamespace.Extender
        Get

        End Get
    End Property

    Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.CodeElement.ExtenderCATID, EnvDTE.CodeNamespace.ExtenderCATID
        Get

        End Get
    End Property

    Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.CodeElement.ExtenderNames, EnvDTE.CodeNamespace.ExtenderNames
        Get

        End Get
    End Property

    ''' <summary>
    ''' No parent namespace is prepended: a Name of "A.B" gives a FullName of "A.B".
    ''' </summary>
    Public ReadOnly Property FullName As String Implements EnvDTE.CodeElement.FullName, EnvDTE.CodeNamespace.FullName
        Get
            Return Name
        End Get
    End Property

    Public ReadOnly Property Children As EnvDTE.CodeElements Implements EnvDTE.CodeElement.Children, EnvDTE.CodeNamespace.Children
        Get

        End Get
    End Property

    ''' <summary>
    ''' An empty getter of an enum type returns the enum's zero value rather than Nothing.
    ''' </summary>
    Public ReadOnly Property InfoLocation As EnvDTE.vsCMInfoLocation Implements EnvDTE.CodeElement.InfoLocation, EnvDTE.CodeNamespace.InfoLocation
        Get

        End Get
    End Property

    ''' <summary>
    ''' These fixed answers identify the element as a namespace and not a type, whatever Name holds.
    ''' </summary>
    Public ReadOnly Property IsCodeType As Boolean Implements EnvDTE.CodeElement.IsCodeType, EnvDTE.CodeNamespace.IsCodeType
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Kind As EnvDTE.vsCMElement Implements EnvDTE.CodeElement.Kind, EnvDTE.CodeNamespace.Kind
        Get
            Return EnvDTE.vsCMElement.vsCMElementNamespace
        End Get
    End Property

    Public ReadOnly Property Language As String Implements EnvDTE.CodeElement.Language, EnvDTE.CodeNamespace.Language
        Get
            '------------
            ' Return the language of the parent file. On error, return "".
            '------------

            If _language IsNot Nothing Then Return _language

            ' With no project item set, the property chain fails and the fallback applies; no
            ' result is cached, so every read repeats the lookup.
            Try
                ' The language comes from the containing project's code model.
                Return ProjectItem.ContainingProject.CodeModel.Language
            Catch
                Return ""
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Neither members nor children are exposed; both properties return Nothing.
    ''' </summary>
    Public ReadOnly Property Members As EnvDTE.CodeElements Implements EnvDTE.CodeNamespace.Members
        Get

        End Get
    End Property

    ''' <summary>
    ''' Name is the only writable identity of the stub, and FullName follows it.
    ''' </summary>
    Public Property Name As String Implements EnvDTE.CodeElement.Name, EnvDTE.CodeNamespace.Name
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
        End Set
    End Property

    ''' <summary>
    ''' No parent is reported for the stub.
    ''' </summary>
    Public ReadOnly Property Parent As Object Implements EnvDTE.CodeNamespace.Parent
        Get

        End Get
    End Property

    Public ReadOnly Property ProjectItem As EnvDTE.ProjectItem Implements EnvDTE.CodeElement.ProjectItem, EnvDTE.CodeNamespace.ProjectItem
        Get
            Return _projectItem
        End Get
    End Property

    Public ReadOnly Property StartPoint As EnvDTE.TextPoint Implements EnvDTE.CodeElement.StartPoint, EnvDTE.CodeNamespace.StartPoint
        Get

        End Get
    End Property

    ''' <summary>
    ''' Must be called before Language can resolve from the project when SetLanguage was not used.
    ''' </summary>
    Public Sub SetProjectItem(ByVal item As EnvDTE.ProjectItem)

        _projectItem = item

    End Sub

    '''
    ''' <summary>
    ''' Sets the language of the parent file.
    ''' </summary>
    ''' 
    ''' <param name="language">The language type.</param>
    ''' 
    Public Sub SetLanguage(ByVal language As String)

        ' Once set, this value takes precedence over the project lookup in Language; passing
        ' Nothing brings the lookup back.
        _language = language

    End Sub

    ''' <summary>
    ''' Returns Nothing for every Part, as GetStartPoint below does.
    ''' </summary>
    Public Function GetEndPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeElement.GetEndPoint, EnvDTE.CodeNamespace.GetEndPoint

    End Function

    Public Function GetStartPoint(Optional ByVal Part As EnvDTE.vsCMPart = EnvDTE.vsCMPart.vsCMPartWholeWithAttributes) As EnvDTE.TextPoint Implements EnvDTE.CodeElement.GetStartPoint, EnvDTE.CodeNamespace.GetStartPoint

    End Function

    'CodeNamespace methods:
    Public Function AddClass(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeClass Implements EnvDTE.CodeNamespace.AddClass
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    ''' <summary>
    ''' The Add methods leave the stub unchanged and return Nothing instead of a new element.
    ''' </summary>
    Public Function AddDelegate(ByVal Name As String, ByVal Type As Object, Optional ByVal Position As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeDelegate Implements EnvDTE.CodeNamespace.AddDelegate
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    Public Function AddEnum(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeEnum Implements EnvDTE.CodeNamespace.AddEnum
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    Public Function AddInterface(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeInterface Implements EnvDTE.CodeNamespace.AddInterface
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    Public Function AddNamespace(ByVal Name As String, Optional ByVal Position As Object = Nothing) As EnvDTE.CodeNamespace Implements EnvDTE.CodeNamespace.AddNamespace
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    Public Function AddStruct(ByVal Name As String, Optional ByVal Position As Object = Nothing, Optional ByVal Bases As Object = Nothing, Optional ByVal ImplementedInterfaces As Object = Nothing, Optional ByVal Access As EnvDTE.vsCMAccess = EnvDTE.vsCMAccess.vsCMAccessDefault) As EnvDTE.CodeStruct Implements EnvDTE.CodeNamespace.AddStruct
        '------------
        ' Required by interface - do nothing.
        '------------
    End Function

    ''' <summary>
    ''' The argument is ignored, and no element is removed.
    ''' </summary>
    Public Sub Remove(ByVal Element As Object) Implements EnvDTE.CodeNamespace.Remove
        '------------
        ' Required by interface - do nothing.
        '------------
    End Sub

End Class
