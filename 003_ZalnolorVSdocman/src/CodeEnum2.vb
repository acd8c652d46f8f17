' Reads and writes an enum's documentation through the code model's CodeEnum, removing the doc
' tags when reading and wrapping the text in a doc tag when writing. Its default accessibility
' depends on whether the enum is nested.
Imports EnvDTE

' Enum element whose doc comment is read from the code model.
Friend Class CodeEnum2
    Inherits EnumDocElement

#Region "Constructor"

    Friend Sub New(ByVal repository As CommentRepository, ByVal projProfile As Zalnolor.VSdocman.Settings.ProjectProfile)
        MyBase.New(repository, projProfile)
        Return
    End Sub

#End Region

#Region "base class overrides"

#Region "DteDocComment"

    Protected Friend Overrides Property DteDocComment() As String
        Get
            Return TrimDocTags(CodeEnum.DocComment)
        End Get
        Set(ByVal value As String)
            CodeEnum.DocComment = WrapInDocTag(value)
            Return
        End Set
    End Property

#End Region

    ''' <summary>
    ''' A nested enum defaults to Private; any other enum defaults to project (Friend) access.
    ''' </summary>
    Protected Overrides Function GetDefaultAccessibility() As vsCMAccess

        If IsNested() Then
            Return vsCMAccess.vsCMAccessPrivate
        End If
        Return vsCMAccess.vsCMAccessProject

    End Function

#End Region

End Class
