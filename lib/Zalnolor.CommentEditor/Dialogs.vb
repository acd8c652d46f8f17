''' <summary>The host's dialog that offers links worth adding to the see-also list.</summary>
Public Interface IInterestingLinksDialog

    ''' <summary>The links the user chose.</summary>
    Property Result() As ListMemberItemCollection
    Function ShowDialog() As DialogResult

End Interface

''' <summary>The host's dialog that picks a code member, topic or file to refer to.</summary>
Public Interface IReferenceSelectDialog

    ''' <summary>Which kinds of target the dialog offers.</summary>
    Property AllowedReferenceType() As AllowedReferenceTypes
    ''' <summary>The pick after ShowDialog: a cref, or "^" and a file path; empty when cancelled.</summary>
    Property Selected() As String
    Function ShowDialog() As DialogResult

End Interface

Public Enum AllowedReferenceTypes
    All
    CodeMember
    ExternalFile
End Enum

''' <summary>The kinds of symbol the reference dialog lists.</summary>
Public Enum SymbolKind
    KindNone
    KindClass
    KindField
    KindDelegate
    KindEnum
    KindEnumMember
    KindEvent
    KindInterface
    KindMethod
    KindModule
    KindNamespace
    KindProperty
    KindStructure
    KindVariable
    KindTopicFolder
    KindTopic
End Enum

Public Enum SymbolAccess
    AccessPublic
    AccessPrivate
    AccessProject
    AccessProtected
    AccessProjectOrProtected
End Enum
