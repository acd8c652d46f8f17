''' <summary>
''' Presents the open solution as an EnvDTE.Project object, identified by a fixed Kind GUID, the
''' solution file name and a settable display name. Almost every other member returns Nothing or
''' does nothing. Saved always reports True, and IsDirty is only a stored flag.
''' </summary>
Friend Class SolutionWideProject
  Implements EnvDTE.Project

#Region " Constants "

  ' project kind of the solution-wide pseudo project
  Public Const SolutionKindGuid As String = "{CF158E87-00FA-471F-BD63-4D25775E94A7}"

#End Region

#Region " Private fields "

  Private _dte As EnvDTE.DTE
  Private _isDirty As Boolean = False
  ''' <summary>
  ''' Default display name, used in UniqueName until Name is set.
  ''' </summary>
  Private _name As String = "SOLUTION-WIDE PROPERTIES"

#End Region

#Region " Constructor "

  Public Sub New(dte As EnvDTE.DTE)

    _dte = dte

  End Sub

#End Region

#Region " Properties "

  Public ReadOnly Property CodeModel As EnvDTE.CodeModel Implements EnvDTE.Project.CodeModel
    Get
      ' Like most members here, this returns Nothing, so callers must handle Nothing for any
      ' project facet other than name, file and DTE.
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property Collection As EnvDTE.Projects Implements EnvDTE.Project.Collection
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property ConfigurationManager As EnvDTE.ConfigurationManager Implements EnvDTE.Project.ConfigurationManager
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Project.DTE
    Get
      Return _dte
    End Get
  End Property

  Public ReadOnly Property Extender(ExtenderName As String) As Object Implements EnvDTE.Project.Extender
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property ExtenderCATID As String Implements EnvDTE.Project.ExtenderCATID
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property ExtenderNames As Object Implements EnvDTE.Project.ExtenderNames
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property FileName As String Implements EnvDTE.Project.FileName
    Get
      ' Delegates to FullName, so both report the solution file.
      Return FullName
    End Get
  End Property

  ''' <summary>
  ''' Read from the DTE at each call, so the value follows whichever solution is open at the time.
  ''' </summary>
  Public ReadOnly Property FullName As String Implements EnvDTE.Project.FullName
    Get
      ' in case of solution name, we will return the solution file name
      Return DTE.Solution.FullName
    End Get
  End Property

  Public ReadOnly Property Globals As EnvDTE.Globals Implements EnvDTE.Project.Globals
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Stored only; setting it triggers nothing else.
  ''' </summary>
  Public Property IsDirty As Boolean Implements EnvDTE.Project.IsDirty
    Get
      Return _isDirty
    End Get
    Set(value As Boolean)
      _isDirty = value
    End Set
  End Property

  Public ReadOnly Property Kind As String Implements EnvDTE.Project.Kind
    Get
      ' project kind code, use constant defined in this file
      Return SolutionWideProject.SolutionKindGuid
    End Get
  End Property

  Public Property Name As String Implements EnvDTE.Project.Name
    Get
      Return _name
    End Get
    Set(value As String)
      _name = value
    End Set
  End Property

  Public ReadOnly Property [Object] As Object Implements EnvDTE.Project.Object
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property ParentProjectItem As EnvDTE.ProjectItem Implements EnvDTE.Project.ParentProjectItem
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property ProjectItems As EnvDTE.ProjectItems Implements EnvDTE.Project.ProjectItems
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property Properties As EnvDTE.Properties Implements EnvDTE.Project.Properties
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Always True, so this object never reports unsaved changes through Saved; assignments are
  ''' ignored.
  ''' </summary>
  Public Property Saved As Boolean Implements EnvDTE.Project.Saved
    Get
      Return True
    End Get
    Set(value As Boolean)
      ' Nothig to do
    End Set
  End Property

  Public ReadOnly Property UniqueName As String Implements EnvDTE.Project.UniqueName
    Get
      ' Example: solution App.sln with the default name gives "<full path>\App.sln++SOLUTION-WIDE
      ' PROPERTIES", so renaming the object changes its unique name.
      Return FullName & "++" & Name
    End Get
  End Property

#End Region

#Region " Methods "

  ''' <summary>
  ''' Deleting, saving and saving under a new name all leave the solution untouched.
  ''' </summary>
  Public Sub Delete() Implements EnvDTE.Project.Delete
    ' nothing to do
  End Sub

  Public Sub Save(Optional FileName As String = "") Implements EnvDTE.Project.Save
    ' nothing to do
  End Sub

  Public Sub SaveAs(NewFileName As String) Implements EnvDTE.Project.SaveAs
    ' nothing to do
  End Sub

#End Region

End Class
