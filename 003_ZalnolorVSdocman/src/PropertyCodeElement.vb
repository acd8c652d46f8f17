'''
''' <summary>
''' Represents an attached property in the code model.
''' </summary>
''' 
''' <remarks>
''' The property is built from its identifier field and its Get/Set accessors.
''' </remarks>
''' 
Friend Class PropertyCodeElement
    Inherits PropertyMember
    Implements IAttachedPropertyElement

    ''' <summary>
    ''' This is filled on the first successful read of ReturnTypeParameter and never cleared.
    ''' </summary>
    Private _returnType As ParamInfo = Nothing                  'the return type of the property
    Private _declarationWithoutParams As String = String.Empty  'declaration without parameter list
    Private _implements As New EntryCollection()
    Private _startPoint As EnvDTE.EditPoint = Nothing
    Private _defaultStartPoint As EnvDTE.EditPoint = Nothing
    Private _endPoint As EnvDTE.EditPoint = Nothing
    Private _defaultEndPoint As EnvDTE.EditPoint = Nothing
    ''' <summary>
    ''' Name, PureName, FullName and the namespace are computed once from the identifier field.
    ''' Later renames of the field are not reflected here.
    ''' </summary>
    Private _name As String = Nothing                           'Name lazy storage
    Private _pureName As String = Nothing                       'PureName lazy storage
    Private _fullName As String = Nothing                       'FullName lazy storage
    Private _namespace As EnvDTE.CodeNamespace = Nothing        'Namespace lazy storage
    Private _typeParams As New TypeParamCollection()

    '''
    ''' <summary>
    ''' Native DTE doc comments are not supported.
    ''' </summary>
    ''' 
    Protected Overrides ReadOnly Property DteDocCommentSupported() As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
            'do nothing
        End Set
    End Property

    '''
    ''' <summary>
    ''' The property has a setter if the Set accessor is assigned.
    ''' </summary>
    ''' 
    Friend Overrides ReadOnly Property HasSetter() As Boolean
        Get
            ' Only the presence of the Set accessor counts. Its declared access is ignored,
            ' and SetterAccess always reports Public.
            Return Not DependencyProperty.SetAccessor Is Nothing
        End Get
    End Property

    '''
    ''' <summary>
    ''' The property has a getter if the Get accessor is assigned.
    ''' </summary>
    ''' 
    Friend Overrides ReadOnly Property HasGetter() As Boolean
        Get
            Return Not DependencyProperty.GetAccessor Is Nothing
        End Get
    End Property

    Friend Overrides ReadOnly Property IsGeneric() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Both accessors are reported as Public whatever the accessor methods themselves declare.
    ''' </summary>
    Friend Overrides ReadOnly Property GetterAccess() As EnvDTE.vsCMAccess
        Get
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        End Get
    End Property

    Friend Overrides ReadOnly Property SetterAccess() As EnvDTE.vsCMAccess
        Get
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        End Get
    End Property

    '''
    ''' <summary>
    ''' The property itself has no attributes.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
        Get
            ' This returns Nothing, not an empty list, so callers must test for Nothing before
            ' iterating.
            Return Nothing
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns the return type taken from the Get or Set accessor.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
        Get
            Try
                If _returnType Is Nothing Then
                    ' Without a Get accessor, the type is taken from the Set accessor's
                    ' parameter at index 2, the second entry, as the list counts from 1. If both
                    ' accessors are missing or the list is shorter, the access throws and Nothing
                    ' is returned.
                    ' _returnType then stays Nothing, so the lookup is retried on the next
                    ' read.
                    If DependencyProperty.GetAccessor Is Nothing Then
                        _returnType = DependencyProperty.SetAccessor.GetParamCollection()(2)
                    Else
                        _returnType = DependencyProperty.GetAccessor.ReturnTypeParameter
                    End If
                End If
                Return _returnType
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsMustOverride() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Declaration without parameter list.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property DeclarationWithoutParams() As String
        Get
            ' Nothing in this class assigns the field, so this is always the empty string.
            Return _declarationWithoutParams
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsOverloads() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsDefault() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns False.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property IsShared() As Boolean
        Get
            Return False
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns an empty collection of implemented members.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetImplements() As EntryCollection
        ' The same collection object is returned on every call, and this class never adds to
        ' it.
        Return _implements
    End Function

    '''
    ''' <summary>
    ''' Start point of the property. If not set, the start point of the identifier field is used.
    ''' </summary>
    ''' 
    Protected Friend Overrides Property StartPoint() As EnvDTE.EditPoint
        Get
            ' Without an explicit start point, the identifier field's start is copied once and
            ' cached. Each call hands out a new EditPoint, so callers can move it without
            ' shifting the cached one.
            If _startPoint Is Nothing Then
                If _defaultStartPoint Is Nothing Then
                    _defaultStartPoint = DependencyProperty.StartPoint.CreateEditPoint()
                End If
                Return _defaultStartPoint.CreateEditPoint()
            Else
                ' The result is a copy placed at the same absolute offset, so moving it leaves
                ' the stored point where it was.
                Dim result As EnvDTE.EditPoint = _startPoint.CreateEditPoint()
                result.MoveToAbsoluteOffset(_startPoint.AbsoluteCharOffset)
                Return result
            End If
        End Get
        Set(ByVal value As EnvDTE.EditPoint)
            _startPoint = value
        End Set
    End Property

    '''
    ''' <summary>
    ''' End point of the property. If not set, the end point of the identifier field is used.
    ''' </summary>
    ''' 
    Protected Friend Overrides Property EndPoint() As EnvDTE.EditPoint
        Get
            If _endPoint Is Nothing Then
                If _defaultEndPoint Is Nothing Then
                    _defaultEndPoint = DependencyProperty.EndPoint.CreateEditPoint()
                End If
                Return _defaultEndPoint.CreateEditPoint()
            Else
                Dim result As EnvDTE.EditPoint = _endPoint.CreateEditPoint()
                result.MoveToAbsoluteOffset(_endPoint.AbsoluteCharOffset)
                Return result
            End If
        End Get
        Set(ByVal value As EnvDTE.EditPoint)
            _endPoint = value
        End Set
    End Property

    '''
    ''' <summary>
    ''' Returns the name without the "Property" suffix. 
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property Name() As String
        Get
            If _name Is Nothing Then
                ' The last eight characters are dropped whatever they are, so "IsOpenProperty"
                ' gives "IsOpen". A field name shorter than eight characters makes Substring
                ' throw.
                _name = DependencyProperty.Name.Substring(0, DependencyProperty.Name.Length - "Property".Length)
            End If
            Return _name
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns the name without the "Property" suffix. 
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property PureName() As String
        Get
            If _pureName Is Nothing Then
                ' This is the same value as Name, with no namespace or type prefix.
                _pureName = Name
            End If
            Return _pureName
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns the full name without the "Property" suffix. 
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property FullName() As String
        Get
            If _fullName Is Nothing Then
                ' For example, "MyApp.Panel.IsOpenProperty" becomes "MyApp.Panel.IsOpen". This
                ' is also the prototype, because Prototype returns FullName.
                _fullName = DependencyProperty.FullName.Substring(0, DependencyProperty.FullName.Length - "Property".Length)
            End If
            Return _fullName
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns the prototype of the property.
    ''' </summary>
    ''' 
    ''' <remarks>
    ''' For this property it is the same as FullName.
    ''' </remarks>
    ''' 
    Protected Friend Overrides ReadOnly Property Prototype() As String
        Get
            Return FullName
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns the namespace of the identifier field.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property Namespac() As EnvDTE.CodeNamespace
        Get
            Try
                ' If the lookup throws, the getter returns Nothing and tries again on the next
                ' read.
                If _namespace Is Nothing Then
                    _namespace = DependencyProperty.Namespac
                End If
                Return _namespace
            Catch
            End Try
        End Get
    End Property

    '''
    ''' <summary>
    ''' Returns Public.
    ''' </summary>
    ''' 
    Protected Friend Overrides ReadOnly Property Accessibility() As EnvDTE.vsCMAccess
        Get
            Return EnvDTE.vsCMAccess.vsCMAccessPublic
        End Get
    End Property

    '''
    ''' <summary>
    ''' Initializes a new instance of the <see cref="PropertyCodeElement" /> class.
    ''' </summary>
    ''' 
    Friend Sub New(ByVal repository As CommentRepository, ByVal identField As VariableElement)
        ' Settings, member element and parent all come from the identifier field, so the
        ' property sits under the same parent element as that field.
        MyBase.New(repository, identField.ProjectSettings)
        Me.MemberElement = identField.MemberElement
        Me.ParentElement = identField.ParentElement
    End Sub

    '''
    ''' <summary>
    ''' Returns an empty collection.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
        ' This is always empty, consistent with IsGeneric returning False.
        Return _typeParams
    End Function

    Protected Friend Overrides Function GetOverridenMember() As CodeMember2
        Return Nothing
    End Function

    '''
    ''' <summary>
    ''' Returns an empty inherited comment.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetInheritedComment() As CommentInfo
        ' A new empty comment is returned on every call, so nothing is inherited from base
        ' members.
        Return New CommentInfo
    End Function

    '''
    ''' <summary>
    ''' Unavailable for the property.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetCrefParamList() As String
        Return String.Empty
    End Function

    '''
    ''' <summary>
    ''' Unavailable for the property.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetParamList() As String
        Return String.Empty
    End Function

    '''
    ''' <summary>
    ''' Unavailable for the property.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetParamListShort() As String
        Return String.Empty
    End Function

    '''
    ''' <summary>
    ''' Unavailable for the property.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
        Return New MemberEntryCollection
    End Function

    '''
    ''' <summary>
    ''' Returns an XML comment which includes the documentation from an external XML file.
    ''' </summary>
    ''' 
    Protected Friend Overrides Function GenerateXmlComment() As LineList
        ' Any failure returns Nothing instead of a line list.
        Try
            Dim result As New LineList
            Dim quote As String = """" 'the " symbol
            ' The XML file is named after the source file with its extension replaced, so
            ' "Panel.vb" gives "Panel.xml". The member is selected by its cref key in the
            ' path.
            Dim line As String = "<include file=" + quote + System.IO.Path.GetFileNameWithoutExtension(Me.FileNames) + ".xml" + quote
            line = line + " path=" + quote + "doc/members/member[@name='" + TopicNameResolver.GetCrefKey(Me) + "']/*" + quote + " />"
            result.Add(line)
            Return result
        Catch
        End Try
    End Function

End Class
