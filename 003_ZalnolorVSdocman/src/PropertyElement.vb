Option Explicit On
Option Strict On
Imports EnvDTE

''' <summary>
''' Property documented from a dependency property field.
''' </summary>
Friend Class PropertyElement
	Inherits PropertyDocumenter
	Implements IAttachedPropertyElement

	''' <summary>
	''' Cache for the return type parameter.
	''' </summary>
	Private m_oParameter As ParamInfo = Nothing

	''' <summary>
	''' This field is never assigned, so DeclarationWithoutParams is always an empty string.
	''' </summary>
	Private m_sDeclarationWithoutParams As String = String.Empty

	''' <summary>
	''' The same empty collection instance is returned on every call.
	''' </summary>
	Private m_oImplementsCache As New EntryCollection()

	Protected Overrides ReadOnly Property DteDocCommentSupported() As Boolean
		Get
			' The doc comment is not read through the DTE element. The getter returns Nothing
			' and assignments are ignored.
			Return False
		End Get
	End Property

	Protected Friend Overrides Property DteDocComment() As String
		Get
			Return Nothing
		End Get
		Set(ByVal value As String)
		End Set
	End Property

	''' <summary>
	''' Whether the set accessor exists.
	''' </summary>
	Friend Overrides ReadOnly Property HasSetter() As Boolean
		Get
			' Whether a setter or getter is reported depends only on whether the field has
			' that accessor.
			Return Me.DependencyProperty.SetAccessor IsNot Nothing
		End Get
	End Property

	''' <summary>
	''' Whether the get accessor exists.
	''' </summary>
	Friend Overrides ReadOnly Property HasGetter() As Boolean
		Get
			Return Me.DependencyProperty.GetAccessor IsNot Nothing
		End Get
	End Property

	''' <summary>
	''' The property is not generic.
	''' </summary>
	Friend Overrides ReadOnly Property IsGeneric() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' The access to the Get accessor.
	''' </summary>
	Friend Overrides ReadOnly Property GetterAccess() As vsCMAccess
		Get
			Return vsCMAccess.vsCMAccessPublic
		End Get
	End Property

	''' <summary>
	''' The access to the Set accessor.
	''' </summary>
	Friend Overrides ReadOnly Property SetterAccess() As vsCMAccess
		Get
			Return vsCMAccess.vsCMAccessPublic
		End Get
	End Property

	''' <summary>
	''' No attributes are available.
	''' </summary>
	Protected Friend Overrides ReadOnly Property Attributes() As List(Of AttributeInfo)
		Get
			Return Nothing
		End Get
	End Property

	''' <summary>
	''' The return type.
	''' </summary>
	Protected Friend Overrides ReadOnly Property ReturnTypeParameter() As ParamInfo
		Get
			Try
				If m_oParameter Is Nothing Then
					If Me.DependencyProperty.GetAccessor Is Nothing Then
						' With no get accessor, the type comes from the set accessor's
						' parameter at index 2. If neither accessor exists, or the index is
						' out of range, the exception is caught and Nothing is returned.
						m_oParameter = Me.DependencyProperty.SetAccessor.GetParamCollection()(2)
					Else
						' return type normally available from the Get accessor method return parameter
						m_oParameter = Me.DependencyProperty.GetAccessor.ReturnTypeParameter
					End If
				End If
				' Only a successful lookup is cached, so after a failure the lookup is tried
				' again on the next read.
				Return m_oParameter
			Catch
				Return Nothing
			End Try
		End Get
	End Property

	''' <summary>
	''' <c>True</c> if it is marked as <c>Overridable</c>.
	''' </summary>
	Protected Friend Overrides ReadOnly Property IsOverridable() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' <c>True</c> if it is marked as <c>Overrides</c>.
	''' </summary>
	Protected Friend Overrides ReadOnly Property IsOverrides() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' <c>True</c> if it has no implementation.
	''' </summary>
	Protected Friend Overrides ReadOnly Property IsMustOverride() As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' <c>True</c> if it is marked as <c>Shadows</c>.
	''' </summary>
	Protected Friend Overrides ReadOnly Property IsShadows() As Boolean
		Get
			Return False
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property DeclarationWithoutParams() As String
		Get
			Return Me.m_sDeclarationWithoutParams
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property IsNotOverridable() As Boolean
		Get
			Return False
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property IsOverloads() As Boolean
		Get
			Return False
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property IsDefault() As Boolean
		Get
			Return False
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property IsShared() As Boolean
		Get
			Return False
		End Get
	End Property

	Protected Friend Overrides Function GetImplements() As EntryCollection
		Return m_oImplementsCache
	End Function

	Private m_oStartPoint As EditPoint = Nothing

	Private m_oStartSourcePoint As EditPoint = Nothing

	''' <summary>
	''' Starting position of the member.
	''' </summary>
	Protected Friend Overrides Property StartPoint() As EditPoint
		Get
			If m_oStartPoint Is Nothing Then
				If m_oStartSourcePoint Is Nothing Then
					' The field's position is read once and kept. Every read hands out a fresh
					' copy, so the cached point itself never moves.
					m_oStartSourcePoint = Me.DependencyProperty.StartPoint.CreateEditPoint()
				End If
				' start point has to create a copy, because the caller modifies the returned EditPoint!
				Return m_oStartSourcePoint.CreateEditPoint()
			Else
				' start point has to create a copy, because the caller modifies the returned EditPoint!
				Dim oCopy As EditPoint = m_oStartPoint.CreateEditPoint()
				' The copy is pinned to the stored offset so it starts exactly where the
				' stored point is.
				oCopy.MoveToAbsoluteOffset(m_oStartPoint.AbsoluteCharOffset)
				Return oCopy
			End If
		End Get
		Set(ByVal value As EditPoint)
			' Once set, this point replaces the field's own position for all later reads.
			m_oStartPoint = value
		End Set
	End Property

	Private m_oEndPoint As EditPoint = Nothing

	Private m_oEndSourcePoint As EditPoint = Nothing

	''' <summary>
	''' End position of the member.
	''' </summary>
	Protected Friend Overrides Property EndPoint() As EditPoint
		Get
			If m_oEndPoint Is Nothing Then
				If m_oEndSourcePoint Is Nothing Then
					' The field's end position is read once and kept. Every read returns a
					' fresh copy of it.
					m_oEndSourcePoint = Me.DependencyProperty.EndPoint.CreateEditPoint()
				End If
				' end point has to create a copy, because the caller modifies the returned EditPoint!
				Return m_oEndSourcePoint.CreateEditPoint()
			Else
				' end point has to create a copy, because the caller modifies the returned EditPoint!
				Dim oCopy As EditPoint = m_oEndPoint.CreateEditPoint()
				oCopy.MoveToAbsoluteOffset(m_oEndPoint.AbsoluteCharOffset)
				Return oCopy
			End If
		End Get
		Set(ByVal value As EditPoint)
			' Once set, this point replaces the field's end position for all later reads.
			m_oEndPoint = value
		End Set
	End Property

	Private m_sNameShort As String = Nothing
	''' <summary>
	''' Name without paramters.
	''' </summary>
	Protected Friend Overrides ReadOnly Property Name() As String
		Get
			If m_sNameShort Is Nothing Then
				' This drops the last eight characters ("Property".Length) without checking
				' that the name ends with them, so "IsOpenProperty" becomes "IsOpen". A field
				' name shorter than eight characters makes Substring throw.
				m_sNameShort = Me.DependencyProperty.Name.Substring(0, Me.DependencyProperty.Name.Length - "Property".Length)
			End If
			Return m_sNameShort
		End Get
	End Property

	Private m_sPureName As String = Nothing

	''' <summary>
	''' Name without parameters or type parameters (generic type).
	''' </summary>
	Protected Friend Overrides ReadOnly Property PureName() As String
		Get
			If m_sPureName Is Nothing Then
				m_sPureName = Me.Name
			End If
			Return m_sPureName
		End Get
	End Property

	Private m_sFullName As String = Nothing

	''' <summary>
	''' Get full name of the member - with full namespace, parameters and generic parameters.
	''' </summary>
	Protected Friend Overrides ReadOnly Property FullName() As String
		Get
			If m_sFullName Is Nothing Then
				' This trims the same eight characters as Name, so "Ns.Panel.IsOpenProperty"
				' becomes "Ns.Panel.IsOpen".
				m_sFullName = Me.DependencyProperty.FullName.Substring(0, Me.DependencyProperty.FullName.Length - "Property".Length)
			End If
			Return m_sFullName
		End Get
	End Property

	Protected Friend Overrides ReadOnly Property Prototype() As String
		Get
			Return Me.FullName
		End Get
	End Property

	Private m_oNamespace As CodeNamespace = Nothing

	''' <summary>
	''' The namespace this member belongs to.
	''' </summary>
	Protected Friend Overrides ReadOnly Property Namespac() As CodeNamespace
		Get
			Try
				If m_oNamespace Is Nothing Then
					m_oNamespace = Me.DependencyProperty.Namespac
				End If
				' If the field's namespace throws, the getter ends without a Return and yields
				' Nothing, and nothing is cached.
				Return m_oNamespace
			Catch
			End Try
		End Get
	End Property

	''' <summary>
	''' Always public.
	''' </summary>
	Protected Friend Overrides ReadOnly Property Accessibility() As vsCMAccess
		Get
			Return vsCMAccess.vsCMAccessPublic
		End Get
	End Property

	Private m_oTypeParams As New TypeParamCollection()

	''' <summary>
	''' Constructor.
	''' </summary>
	Friend Sub New(ByVal repository As CommentRepository, ByVal identField As VariableElement)
		MyBase.New(repository, identField.ProjectSettings)
		' Accessors, names, positions and the namespace are all taken from this field. Member
		' and parent come from the field, so the property is placed in the field's containing
		' type.
		Me._dependencyProperty = identField
		Me.MemberElement = identField.MemberElement
		Me.ParentElement = identField.ParentElement
	End Sub

	''' <summary>
	''' The property does not have any type parameters.
	''' </summary>
	Protected Friend Overrides Function GetTypeParamCollection() As TypeParamCollection
		Return m_oTypeParams
	End Function

	''' <summary>
	''' There is no overridden member.
	''' </summary>
	Protected Friend Overrides Function GetOverridenMember() As CodeMember2
		Return Nothing
	End Function

	''' <summary>
	''' Inherited comment is not supported for properties.
	''' </summary>
	Protected Friend Overrides Function GetInheritedComment() As CommentInfo
		' The new CommentInfo has no XML lines, so its IsEmpty is True.
		Return New CommentInfo()
	End Function

	''' <summary>
	''' In properties there is no method like signature for section cref. Empty string returned.
	''' </summary>
	Protected Friend Overrides Function GetCrefParamList() As String
		Return String.Empty
	End Function

	''' <summary>
	''' In properties there is no method like parameter list. Empty string returned.
	''' </summary>
	Protected Friend Overrides Function GetParamList() As String
		Return String.Empty
	End Function

	''' <summary>
	''' In properties there is no method like parameter list. Empty string returned.
	''' </summary>
	Protected Friend Overrides Function GetParamListShort() As String
		Return String.Empty
	End Function

	''' <summary>
	''' There are no parameters.
	''' </summary>
	Protected Friend Overrides Function GetParamCollection() As MemberEntryCollection
		Return New MemberEntryCollection()
	End Function

	''' <summary>
	''' Generates xml comment that includes the member comment from the XML documentation file.
	''' </summary>
	Protected Friend Overrides Function GenerateXmlComment() As LineList
		Dim oComment As LineList
		Dim sLine As String
		Try
			oComment = New LineList()
			sLine = "<include file=""" ' do not localize
			sLine = sLine & System.IO.Path.GetFileNameWithoutExtension(Me.FileNames) & ".xml"""
			sLine &= " path=""doc/members/member[@name='"
			sLine = sLine & TopicNameResolver.GetCrefKey(Me) & "']/*"" />"
			oComment.Add(sLine)
			' Any failure while building the line falls through the Catch, and the function
			' then returns Nothing instead of a list.
			Return oComment
		Catch
		End Try
	End Function

End Class
