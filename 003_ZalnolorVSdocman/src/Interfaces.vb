#Region "Imports"

Imports System.Runtime.InteropServices
Imports Zalnolor.CommentEditor

#End Region 'Imports

#Region "Global components"

Friend Enum Toggle
    Off = 0
    [On] = 1
End Enum

Friend Enum Level
    Low = 0
    Medium = 1
    High = 2
End Enum

''' <summary>
''' Default is 0, so an unset OutputFormat reads as Default.
''' </summary>
Friend Enum OutputFormat
    [Default] = 0
    Html = 1
    Chm = 2
    Pdf = 3
End Enum

''' <summary>
''' Unknown is -1 so False and True keep 0 and 1; a variable that is never set reads as False,
''' not Unknown.
''' </summary>
Friend Enum TriState
    Unknown = -1
    [False] = 0
    [True] = 1
End Enum

''' <summary>
''' Overloadable operators, named as in metadata (op_Addition, ...). The VB names stand for the
''' same values.
''' </summary>
Friend Enum OperatorKind
    None = -1
    Addition = 0
    BitwiseAnd
    BitwiseOr
    Concatenate
    Decrement
    Division
    Equality
    ExclusiveOr
    Explicit
    Exponent
    [False]
    GreaterThan
    GreaterThanOrEqual
    Implicit
    Increment
    Inequality
    IntegerDivision
    LeftShift
    LessThan
    LessThanOrEqual
    [Like]
    LogicalNot
    Modulus
    Multiply
    OnesComplement
    RightShift
    Subtraction
    [True]
    UnaryNegation
    UnaryPlus
    Add = Addition
    [And] = BitwiseAnd
    [Or] = BitwiseOr
    [Xor] = ExclusiveOr
    Divide = Division
    IntegerDivide = IntegerDivision
    Equal = Equality
    IsFalse = [False]
    IsTrue = [True]
    IsGreater = GreaterThan
    IsGreaterEqual = GreaterThanOrEqual
    IsLess = LessThan
    IsLessEqual = LessThanOrEqual
    [Narrowing] = Explicit
    [Widening] = Implicit
    CtypeNarrowing = Explicit
    CtypeWidening = Implicit
    [Not] = LogicalNot
    OperatorNot = LogicalNot
    Subtract = Subtraction
    UnaryMinus = UnaryNegation
End Enum

''' <summary>
''' A generic type parameter with its constraints.
''' </summary>
Friend Interface ITypeParameter
    ReadOnly Property Name() As String
    ReadOnly Property Constraints() As MemberEntryCollection
End Interface

''' <summary>
''' Marks the code elements of attached properties.
''' </summary>
Friend Interface IAttachedPropertyElement
End Interface

''' <summary>
''' A value type, so GetThreadSafety hands back a copy and changing its fields does not change the
''' source. CustomText is Nothing until set.
''' </summary>
Friend Structure GenerationOptions

#Region "Public fields"

    Public IsDefined As Boolean
    Public IsStatic As Boolean
    Public IsInstance As Boolean
    Public CustomText As String

#End Region 'Public fields


End Structure

''' <summary>
''' COM-visible with a fixed Guid and DispIds; automation clients bind by these numbers, so
''' changing the Guid or any DispId breaks existing callers.
''' </summary>
<Guid("F2BA2BEA-9FC5-4baf-A8CE-2176AAC9FD9F"), ComVisible(True)> _
Public Interface ICommandLineConnector

#Region "Properties"

    <DispId(1)> _
    Property CmdLineLogFile() As String
    ''' <summary>
    ''' Lets a command-line caller check whether the solution has finished loading before it
    ''' starts a compile.
    ''' </summary>
    <DispId(2)> _
    ReadOnly Property IsSolutionFullyLoaded() As Boolean

#End Region 'Properties

#Region "Methods"

    <DispId(4)> _
    Sub CompileProjectCommandLine(ByVal projectName As String, ByVal projectProfileName As String)
    <DispId(5)> _
    Sub CompileSolutionCommandLine(ByVal solutionProfileName As String)
    <DispId(6)> _
    Sub CompileSolutionToSingleDocCommandLine(ByVal solutionProfileName As String)
    <DispId(7)> _
    Sub LoadProject(ByVal projectPath As String)
    <DispId(8)> _
    Sub LoadSolution(ByVal solutionPath As String)
    <DispId(9)> _
    Sub ActivateProject(ByVal projectPath As String)

#End Region 'Methods


End Interface

''' <summary>
''' Supplies one project's settings and input files to documentation generation.
''' </summary>
Friend Interface IProjectDocumentation

#Region "Properties"

    Property CommentLines() As LineList
    Property IsEnabled() As Boolean
    Property Member() As CodeMember2

#End Region 'Properties

#Region "Methods"

    Function GetSeeAlso() As EntryCollection
    Function GetExceptions() As EntryCollection
    Function GetPermissions() As EntryCollection
    Function GetIncludes() As IncludeInfoCollection
    Function GetExample() As String
    Function GetOverloadsExample() As String
    Function GetParams() As EntryCollection
    Function GetTypeParams() As EntryCollection
    Function GetSettingsLists() As System.Collections.Generic.List(Of EntryCollection)
    Function GetSummary() As String
    Function GetOverloadsSummary() As String
    Function GetRemarks() As String
    Function GetOverloadsRemarks() As String
    Function GetReturns() As String
    Function GetAuthor() As String
    Function GetValue() As String
    Function GetRevision() As String
    Function GetVersion() As String

    Function GetUserTags() As EntryCollection
    Function GetIncludeSource() As String
    Function GetCompileWhen() As String
    Function GetUnknownTopLevelTags() As String


    ''' <summary>
    ''' Returns a structure, so every call gives a separate copy.
    ''' </summary>
    Function GetThreadSafety() As GenerationOptions
#End Region 'Methods


End Interface

''' <summary>
''' Both methods return the resolved type name. Remainder is Optional ByRef, so callers may omit it or
''' read extra text from it.
''' </summary>
Friend Interface IPathResolver

#Region "Methods"

    Function ResolveTypeName(ByVal type As String, ByVal member As CodeMember2, Optional ByRef remainder As String = "") As String
    Function ResolveFieldTypeName(ByVal type As String, ByVal member As CodeMember2, Optional ByRef remainder As String = "") As String
    ReadOnly Property ProjectItem() As EnvDTE.ProjectItem
    ReadOnly Property [Imports]() As ImportCollection

#End Region 'Methods


End Interface

Friend Interface ITextConverter

#Region "Methods"

    Function ConvertText(ByVal text As String) As String
    Function ConvertItem(ByVal reference As DocReference) As String

#End Region 'Methods


End Interface

Friend Interface ITextSource

#Region "Methods"

    Function GetDeclaration() As String
    Function GetTitleText() As String

#End Region 'Methods


End Interface

Namespace Logging

    Friend Interface ILogger

#Region "Methods"

        Sub Write(ByVal message As String)
        ''' <summary>
        ''' Ties a message to a file position given by line and column.
        ''' </summary>
        Sub WriteEntry(ByVal message As String, ByVal fileName As String, ByVal line As Integer, ByVal column As Integer)
        Sub WriteProfile(ByVal message As String, ByVal member As CodeMember2)
        Sub WriteWarning(ByVal message As String)
        Sub Flush()

#End Region 'Methods


    End Interface
End Namespace

Namespace Settings


    ''' <summary>
    ''' Interface which should be provides storage for profiles. 
    ''' </summary>
    Public Interface IProfileProvider

#Region "Methods"

        ''' <summary>
        ''' Like the other methods here, returns False on failure, and ErrorMessage then holds the
        ''' text.
        ''' </summary>
        Function DeleteProfile(ByVal profileName As String) As Boolean
        ''' <summary>
        ''' Deletes the storage for all profiles (cleanup for uninstall). 
        ''' </summary>
        ''' <returns>True if storage is successfully cleared.</returns> 
        Function DeleteStorage() As Boolean
        ''' <summary>
        ''' Returns the enumeration of all profile names. 
        ''' </summary>
        ''' <returns>The list of profile names.</returns> 
        Function GetAllProfileNames() As IEnumerable(Of String)
        ''' <summary>
        ''' Reads the metadata value. 
        ''' </summary>
        ''' <param name="metadataName"></param>
        ''' <returns>Metadata value as string if exists.</returns> 
        Function ReadMetadata(ByVal metadataName As String) As String
        ''' <summary>
        ''' Reads the profile from the storage and fills it. 
        ''' </summary>
        ''' <param name="profile">Profile instance to be filled with settings.</param>
        ''' <param name="profileName">Name of the profile to read.</param>
        ''' <param name="resetNotFoundProperties">True if the properties should be filled with default values if not found in the storage. False to leave the existing values untouched.</param>
        ''' <returns>True for successfull reading.</returns>        
        Function Read(ByVal profile As Profile, ByVal profileName As String, ByVal resetNotFoundProperties As Boolean) As Boolean
        ''' <summary>
        ''' Writes the profile to the storage. 
        ''' </summary>
        ''' <param name="profile">Profile instance to save.</param>
        ''' <returns>True for successfull save.</returns>
        Function Write(ByVal profile As Profile) As Boolean
        ''' <summary>
        ''' Stores a named value beside the profiles, read back with ReadMetadata.
        ''' </summary>
        Function WriteMetadata(ByVal metadataName As String, ByVal value As String) As Boolean

#End Region 'Methods

#Region "Properties"

        ''' <summary>
        ''' Explains the last False result from a method of this interface.
        ''' </summary>
        ReadOnly Property ErrorMessage() As String

#End Region 'Properties


    End Interface

End Namespace

#End Region 'Global components
