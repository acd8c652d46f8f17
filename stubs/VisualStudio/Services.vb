' Stand-in for Visual Studio: the IDE's globals, status bar, source control and undo context, as
' far as the project calls them, and the services it asks the DTE for: the solution and the type
' service that lists the types of a project's references. Nothing is under source control here,
' and no undo is recorded. Every other member throws NotImplementedException.
Imports System.Reflection
Imports System.Reflection.Emit
Imports Microsoft.VisualStudio.Shell.Interop

''' <summary>
''' Named values that programs and add-ins share through the IDE. A name never set reads Nothing.
''' </summary>
Public Class Globals
    Implements EnvDTE.Globals

    Private ReadOnly m_variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Globals.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.Globals.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property VariableValue(ByVal VariableName As String) As Object Implements EnvDTE.Globals.VariableValue
        Get
            Dim value As Object = Nothing
            m_variables.TryGetValue(VariableName, value)
            Return value
        End Get
        Set(value As Object)
            m_variables(VariableName) = value
        End Set
    End Property

    Public Property VariablePersists(ByVal VariableName As String) As Boolean Implements EnvDTE.Globals.VariablePersists
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Boolean)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property VariableExists(ByVal Name As String) As Boolean Implements EnvDTE.Globals.VariableExists
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property VariableNames As Object Implements EnvDTE.Globals.VariableNames
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class StatusBar
    Implements EnvDTE.StatusBar

    Private m_text As String = ""

    Public Sub Clear() Implements EnvDTE.StatusBar.Clear
        Throw New NotImplementedException()
    End Sub

    Public Sub Animate(ByVal [On] As Boolean, ByVal AnimationType As Object) Implements EnvDTE.StatusBar.Animate
        Throw New NotImplementedException()
    End Sub

    Public Sub Progress(ByVal InProgress As Boolean, Optional ByVal Label As String = "", Optional ByVal AmountCompleted As Integer = 0, Optional ByVal Total As Integer = 0) Implements EnvDTE.StatusBar.Progress
        Throw New NotImplementedException()
    End Sub

    Public Sub SetXYWidthHeight(ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer) Implements EnvDTE.StatusBar.SetXYWidthHeight
        Throw New NotImplementedException()
    End Sub

    Public Sub SetLineColumnCharacter(ByVal Line As Integer, ByVal Column As Integer, ByVal Character As Integer) Implements EnvDTE.StatusBar.SetLineColumnCharacter
        Throw New NotImplementedException()
    End Sub

    Public Sub Highlight(ByVal Highlight As Boolean) Implements EnvDTE.StatusBar.Highlight
        Throw New NotImplementedException()
    End Sub

    Public Function ShowTextUpdates(ByVal TextUpdates As Boolean) As Boolean Implements EnvDTE.StatusBar.ShowTextUpdates
        Throw New NotImplementedException()
    End Function

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.StatusBar.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.StatusBar.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public Property Text As String Implements EnvDTE.StatusBar.Text
        Get
            Return m_text
        End Get
        Set(value As String)
            ' The text is only kept in this field for the getter to hand back and nothing is
            ' displayed, whereas Visual Studio shows it in the IDE's status bar.
            m_text = value
        End Set
    End Property

End Class

''' <summary>
''' No item is under source control, so none is checked out or can be.
''' </summary>
Public Class SourceControl
    Implements EnvDTE.SourceControl

    Public Function IsItemUnderSCC(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.IsItemUnderSCC
        Return False
    End Function

    Public Function IsItemCheckedOut(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.IsItemCheckedOut
        Return False
    End Function

    Public Function CheckOutItem(ByVal ItemName As String) As Boolean Implements EnvDTE.SourceControl.CheckOutItem
        Return False
    End Function

    Public Function CheckOutItems(ByRef ItemNames As Object()) As Boolean Implements EnvDTE.SourceControl.CheckOutItems
        Throw New NotImplementedException()
    End Function

    Public Sub ExcludeItem(ByVal ProjectFile As String, ByVal ItemName As String) Implements EnvDTE.SourceControl.ExcludeItem
        Throw New NotImplementedException()
    End Sub

    Public Sub ExcludeItems(ByVal ProjectFile As String, ByRef ItemNames As Object()) Implements EnvDTE.SourceControl.ExcludeItems
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.SourceControl.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.SourceControl.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

''' <summary>
''' Opens and closes an undo unit. Edits made while it is open are not recorded for undo.
''' </summary>
Public Class UndoContext
    Implements EnvDTE.UndoContext

    Private m_isOpen As Boolean = False

    Public Sub Open(ByVal Name As String, Optional ByVal Strict As Boolean = False) Implements EnvDTE.UndoContext.Open
        ' Name and Strict are ignored and only the open flag changes, whereas Visual Studio shows
        ' the name as the unit's entry in its undo list.
        m_isOpen = True
    End Sub

    Public Sub Close() Implements EnvDTE.UndoContext.Close
        m_isOpen = False
    End Sub

    Public Sub SetAborted() Implements EnvDTE.UndoContext.SetAborted
        Throw New NotImplementedException()
    End Sub

    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.UndoContext.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.DTE Implements EnvDTE.UndoContext.Parent
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsStrict As Boolean Implements EnvDTE.UndoContext.IsStrict
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsAborted As Boolean Implements EnvDTE.UndoContext.IsAborted
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property IsOpen As Boolean Implements EnvDTE.UndoContext.IsOpen
        Get
            Return m_isOpen
        End Get
    End Property

End Class

''' <summary>
''' The solution service (SVsSolution): only finding a project's hierarchy by its unique name.
''' </summary>
Public Class SolutionService
    Implements IVsSolution

    Private ReadOnly m_solution As EnvDTE.Solution

    Friend Sub New(ByVal solution As EnvDTE.Solution)
        m_solution = solution
    End Sub

    Public Function GetProjectEnum(ByVal grfEnumFlags As UInteger, ByRef rguidEnumOnlyThisType As Guid, ByRef ppenum As IEnumHierarchies) As Integer Implements IVsSolution.GetProjectEnum
        Throw New NotImplementedException()
    End Function

    Public Function CreateProject(ByRef rguidProjectType As Guid, ByVal lpszMoniker As String, ByVal lpszLocation As String, ByVal lpszName As String, ByVal grfCreateFlags As UInteger, ByRef iidProject As Guid, ByRef ppProject As IntPtr) As Integer Implements IVsSolution.CreateProject
        Throw New NotImplementedException()
    End Function

    Public Function GenerateUniqueProjectName(ByVal lpszRoot As String, ByRef pbstrProjectName As String) As Integer Implements IVsSolution.GenerateUniqueProjectName
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectOfGuid(ByRef rguidProjectID As Guid, ByRef ppHierarchy As IVsHierarchy) As Integer Implements IVsSolution.GetProjectOfGuid
        Throw New NotImplementedException()
    End Function

    Public Function GetGuidOfProject(ByVal pHierarchy As IVsHierarchy, ByRef pguidProjectID As Guid) As Integer Implements IVsSolution.GetGuidOfProject
        Throw New NotImplementedException()
    End Function

    Public Function GetSolutionInfo(ByRef pbstrSolutionDirectory As String, ByRef pbstrSolutionFile As String, ByRef pbstrUserOptsFile As String) As Integer Implements IVsSolution.GetSolutionInfo
        Throw New NotImplementedException()
    End Function

    Public Function AdviseSolutionEvents(ByVal pSink As IVsSolutionEvents, ByRef pdwCookie As UInteger) As Integer Implements IVsSolution.AdviseSolutionEvents
        Throw New NotImplementedException()
    End Function

    Public Function UnadviseSolutionEvents(ByVal dwCookie As UInteger) As Integer Implements IVsSolution.UnadviseSolutionEvents
        Throw New NotImplementedException()
    End Function

    Public Function SaveSolutionElement(ByVal grfSaveOpts As UInteger, ByVal pHier As IVsHierarchy, ByVal docCookie As UInteger) As Integer Implements IVsSolution.SaveSolutionElement
        Throw New NotImplementedException()
    End Function

    Public Function CloseSolutionElement(ByVal grfCloseOpts As UInteger, ByVal pHier As IVsHierarchy, ByVal docCookie As UInteger) As Integer Implements IVsSolution.CloseSolutionElement
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectOfProjref(ByVal pszProjref As String, ByRef ppHierarchy As IVsHierarchy, ByRef pbstrUpdatedProjref As String, ByVal puprUpdateReason As VSUPDATEPROJREFREASON()) As Integer Implements IVsSolution.GetProjectOfProjref
        Throw New NotImplementedException()
    End Function

    Public Function GetProjrefOfProject(ByVal pHierarchy As IVsHierarchy, ByRef pbstrProjref As String) As Integer Implements IVsSolution.GetProjrefOfProject
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectInfoOfProjref(ByVal pszProjref As String, ByVal propid As Integer, ByRef pvar As Object) As Integer Implements IVsSolution.GetProjectInfoOfProjref
        Throw New NotImplementedException()
    End Function

    Public Function AddVirtualProject(ByVal pHierarchy As IVsHierarchy, ByVal grfAddVPFlags As UInteger) As Integer Implements IVsSolution.AddVirtualProject
        Throw New NotImplementedException()
    End Function

    Public Function GetItemOfProjref(ByVal pszProjref As String, ByRef ppHierarchy As IVsHierarchy, ByRef pitemid As UInteger, ByRef pbstrUpdatedProjref As String, ByVal puprUpdateReason As VSUPDATEPROJREFREASON()) As Integer Implements IVsSolution.GetItemOfProjref
        Throw New NotImplementedException()
    End Function

    Public Function GetProjrefOfItem(ByVal pHierarchy As IVsHierarchy, ByVal itemid As UInteger, ByRef pbstrProjref As String) As Integer Implements IVsSolution.GetProjrefOfItem
        Throw New NotImplementedException()
    End Function

    Public Function GetItemInfoOfProjref(ByVal pszProjref As String, ByVal propid As Integer, ByRef pvar As Object) As Integer Implements IVsSolution.GetItemInfoOfProjref
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' The hierarchy of the project with that unique name; E_INVALIDARG when there is none.
    ''' </summary>
    Public Function GetProjectOfUniqueName(ByVal pszUniqueName As String, ByRef ppHierarchy As IVsHierarchy) As Integer Implements IVsSolution.GetProjectOfUniqueName
        For Each project As EnvDTE.Project In m_solution.Projects
            If String.Equals(project.UniqueName, pszUniqueName, StringComparison.OrdinalIgnoreCase) Then
                ' A new ProjectHierarchy is made on every call, so two lookups of one project give
                ' two different objects. Visual Studio instead returns the project's own
                ' hierarchy, which also answers the hierarchy members that throw here.
                ppHierarchy = New ProjectHierarchy(project)
                Return 0
            End If
        Next
        ppHierarchy = Nothing
        Return &H80070057
    End Function

    Public Function GetUniqueNameOfProject(ByVal pHierarchy As IVsHierarchy, ByRef pbstrUniqueName As String) As Integer Implements IVsSolution.GetUniqueNameOfProject
        Throw New NotImplementedException()
    End Function

    Public Function GetProperty(ByVal propid As Integer, ByRef pvar As Object) As Integer Implements IVsSolution.GetProperty
        Throw New NotImplementedException()
    End Function

    Public Function SetProperty(ByVal propid As Integer, ByVal var As Object) As Integer Implements IVsSolution.SetProperty
        Throw New NotImplementedException()
    End Function

    Public Function OpenSolutionFile(ByVal grfOpenOpts As UInteger, ByVal pszFilename As String) As Integer Implements IVsSolution.OpenSolutionFile
        Throw New NotImplementedException()
    End Function

    Public Function QueryEditSolutionFile(ByRef pdwEditResult As UInteger) As Integer Implements IVsSolution.QueryEditSolutionFile
        Throw New NotImplementedException()
    End Function

    Public Function CreateSolution(ByVal lpszLocation As String, ByVal lpszName As String, ByVal grfCreateFlags As UInteger) As Integer Implements IVsSolution.CreateSolution
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectFactory(ByVal dwReserved As UInteger, ByVal pguidProjectType As Guid(), ByVal pszMkProject As String, ByRef ppProjectFactory As IVsProjectFactory) As Integer Implements IVsSolution.GetProjectFactory
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectTypeGuid(ByVal dwReserved As UInteger, ByVal pszMkProject As String, ByRef pguidProjectType As Guid) As Integer Implements IVsSolution.GetProjectTypeGuid
        Throw New NotImplementedException()
    End Function

    Public Function OpenSolutionViaDlg(ByVal pszStartDirectory As String, ByVal fDefaultToAllProjectsFilter As Integer) As Integer Implements IVsSolution.OpenSolutionViaDlg
        Throw New NotImplementedException()
    End Function

    Public Function AddVirtualProjectEx(ByVal pHierarchy As IVsHierarchy, ByVal grfAddVPFlags As UInteger, ByRef rguidProjectID As Guid) As Integer Implements IVsSolution.AddVirtualProjectEx
        Throw New NotImplementedException()
    End Function

    Public Function QueryRenameProject(ByVal pProject As IVsProject, ByVal pszMkOldName As String, ByVal pszMkNewName As String, ByVal dwReserved As UInteger, ByRef pfRenameCanContinue As Integer) As Integer Implements IVsSolution.QueryRenameProject
        Throw New NotImplementedException()
    End Function

    Public Function OnAfterRenameProject(ByVal pProject As IVsProject, ByVal pszMkOldName As String, ByVal pszMkNewName As String, ByVal dwReserved As UInteger) As Integer Implements IVsSolution.OnAfterRenameProject
        Throw New NotImplementedException()
    End Function

    Public Function RemoveVirtualProject(ByVal pHierarchy As IVsHierarchy, ByVal grfRemoveVPFlags As UInteger) As Integer Implements IVsSolution.RemoveVirtualProject
        Throw New NotImplementedException()
    End Function

    Public Function CreateNewProjectViaDlg(ByVal pszExpand As String, ByVal pszSelect As String, ByVal dwReserved As UInteger) As Integer Implements IVsSolution.CreateNewProjectViaDlg
        Throw New NotImplementedException()
    End Function

    Public Function GetVirtualProjectFlags(ByVal pHierarchy As IVsHierarchy, ByRef pgrfAddVPFlags As UInteger) As Integer Implements IVsSolution.GetVirtualProjectFlags
        Throw New NotImplementedException()
    End Function

    Public Function GenerateNextDefaultProjectName(ByVal pszBaseName As String, ByVal pszLocation As String, ByRef pbstrProjectName As String) As Integer Implements IVsSolution.GenerateNextDefaultProjectName
        Throw New NotImplementedException()
    End Function

    Public Function GetProjectFilesInSolution(ByVal grfGetOpts As UInteger, ByVal cProjects As UInteger, ByVal rgbstrProjectNames As String(), ByRef pcProjectsFetched As UInteger) As Integer Implements IVsSolution.GetProjectFilesInSolution
        Throw New NotImplementedException()
    End Function

    Public Function CanCreateNewProjectAtLocation(ByVal fCreateNewSolution As Integer, ByVal pszFullProjectFilePath As String, ByRef pfCanCreate As Integer) As Integer Implements IVsSolution.CanCreateNewProjectAtLocation
        Throw New NotImplementedException()
    End Function

End Class

''' <summary>
''' A project as a hierarchy: it only carries the project to the type service.
''' </summary>
Public Class ProjectHierarchy
    Implements IVsHierarchy

    Friend ReadOnly Project As EnvDTE.Project

    Friend Sub New(ByVal project As EnvDTE.Project)
        Me.Project = project
    End Sub

    Public Function SetSite(ByVal psp As Microsoft.VisualStudio.OLE.Interop.IServiceProvider) As Integer Implements IVsHierarchy.SetSite
        Throw New NotImplementedException()
    End Function

    Public Function GetSite(ByRef ppSP As Microsoft.VisualStudio.OLE.Interop.IServiceProvider) As Integer Implements IVsHierarchy.GetSite
        Throw New NotImplementedException()
    End Function

    Public Function QueryClose(ByRef pfCanClose As Integer) As Integer Implements IVsHierarchy.QueryClose
        Throw New NotImplementedException()
    End Function

    Public Function Close() As Integer Implements IVsHierarchy.Close
        Throw New NotImplementedException()
    End Function

    Public Function GetGuidProperty(ByVal itemid As UInteger, ByVal propid As Integer, ByRef pguid As Guid) As Integer Implements IVsHierarchy.GetGuidProperty
        Throw New NotImplementedException()
    End Function

    Public Function SetGuidProperty(ByVal itemid As UInteger, ByVal propid As Integer, ByRef rguid As Guid) As Integer Implements IVsHierarchy.SetGuidProperty
        Throw New NotImplementedException()
    End Function

    Public Function GetProperty(ByVal itemid As UInteger, ByVal propid As Integer, ByRef pvar As Object) As Integer Implements IVsHierarchy.GetProperty
        Throw New NotImplementedException()
    End Function

    Public Function SetProperty(ByVal itemid As UInteger, ByVal propid As Integer, ByVal var As Object) As Integer Implements IVsHierarchy.SetProperty
        Throw New NotImplementedException()
    End Function

    Public Function GetNestedHierarchy(ByVal itemid As UInteger, ByRef iidHierarchyNested As Guid, ByRef ppHierarchyNested As IntPtr, ByRef pitemidNested As UInteger) As Integer Implements IVsHierarchy.GetNestedHierarchy
        Throw New NotImplementedException()
    End Function

    Public Function GetCanonicalName(ByVal itemid As UInteger, ByRef pbstrName As String) As Integer Implements IVsHierarchy.GetCanonicalName
        Throw New NotImplementedException()
    End Function

    Public Function ParseCanonicalName(ByVal pszName As String, ByRef pitemid As UInteger) As Integer Implements IVsHierarchy.ParseCanonicalName
        Throw New NotImplementedException()
    End Function

    Public Function Unused0() As Integer Implements IVsHierarchy.Unused0
        Throw New NotImplementedException()
    End Function

    Public Function AdviseHierarchyEvents(ByVal pEventSink As IVsHierarchyEvents, ByRef pdwCookie As UInteger) As Integer Implements IVsHierarchy.AdviseHierarchyEvents
        Throw New NotImplementedException()
    End Function

    Public Function UnadviseHierarchyEvents(ByVal dwCookie As UInteger) As Integer Implements IVsHierarchy.UnadviseHierarchyEvents
        Throw New NotImplementedException()
    End Function

    Public Function Unused1() As Integer Implements IVsHierarchy.Unused1
        Throw New NotImplementedException()
    End Function

    Public Function Unused2() As Integer Implements IVsHierarchy.Unused2
        Throw New NotImplementedException()
    End Function

    Public Function Unused3() As Integer Implements IVsHierarchy.Unused3
        Throw New NotImplementedException()
    End Function

    Public Function Unused4() As Integer Implements IVsHierarchy.Unused4
        Throw New NotImplementedException()
    End Function

End Class

''' <summary>
''' The type service (DynamicTypeService) gives a project's type discovery. Visual Basic can't
''' override the service's abstract events, so its class is made when first asked for: every
''' abstract member does nothing and returns Nothing or False, except GetTypeDiscoveryService, which
''' returns a TypeDiscovery over the hierarchy's project.
''' </summary>
Public NotInheritable Class TypeService

    Private Shared s_serviceType As Type

    Friend Shared Function Create() As Object
        If s_serviceType Is Nothing Then
            Dim baseType As Type = GetType(Microsoft.VisualStudio.Shell.Design.DynamicTypeService)
            Dim builder As TypeBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("TypeService"), AssemblyBuilderAccess.Run) _
                .DefineDynamicModule("TypeService").DefineType("TypeService", TypeAttributes.Public, baseType)
            For Each method As MethodInfo In baseType.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(m) m.IsAbstract)
                Dim parameters As Type() = method.GetParameters().Select(Function(p) p.ParameterType).ToArray()
                Dim body As MethodBuilder = builder.DefineMethod(method.Name, method.Attributes And Not MethodAttributes.Abstract, method.ReturnType, parameters)
                Dim il As ILGenerator = body.GetILGenerator()
                If method.Name = "GetTypeDiscoveryService" Then
                    il.Emit(OpCodes.Ldarg_1)
                    il.Emit(OpCodes.Newobj, GetType(TypeDiscovery).GetConstructor(New Type() {GetType(IVsHierarchy)}))
                ElseIf method.ReturnType Is GetType(Boolean) Then
                    il.Emit(OpCodes.Ldc_I4_0)
                ElseIf method.ReturnType IsNot GetType(Void) Then
                    il.Emit(OpCodes.Ldnull)
                End If
                il.Emit(OpCodes.Ret)
                builder.DefineMethodOverride(body, method)
            Next
            s_serviceType = builder.CreateType()
        End If
        Return Activator.CreateInstance(s_serviceType)
    End Function

End Class

''' <summary>
''' The types a project can use from its references: the public types of each referenced assembly
''' file that loads, and of mscorlib, which every project references.
''' </summary>
Public Class TypeDiscovery
    Implements System.ComponentModel.Design.ITypeDiscoveryService

    Private ReadOnly m_project As EnvDTE.Project

    Public Sub New(ByVal hierarchy As IVsHierarchy)
        ' Only hierarchies made by this stub's solution service can be cast here. Any other
        ' IVsHierarchy fails with InvalidCastException, while Visual Studio's service accepts any
        ' project hierarchy.
        m_project = DirectCast(hierarchy, ProjectHierarchy).Project
    End Sub

    ''' <summary>
    ''' The types derived from baseType (all types for Nothing); excludeGlobalTypes leaves out those
    ''' of assemblies in the global assembly cache.
    ''' </summary>
    Public Function GetTypes(ByVal baseType As Type, ByVal excludeGlobalTypes As Boolean) As System.Collections.ICollection Implements System.ComponentModel.Design.ITypeDiscoveryService.GetTypes
        Dim assemblies As New List(Of Assembly) From {GetType(Object).Assembly}
        For Each reference As VSLangProj.Reference In DirectCast(m_project.Object, VSLangProj.VSProject).References
            Try
                Dim referenced As Assembly = Assembly.LoadFrom(reference.Path)
                If Not assemblies.Contains(referenced) Then assemblies.Add(referenced)
            Catch
                ' A project, or a file that is not there or not an assembly.
            End Try
        Next
        Dim types As New List(Of Type)
        For Each found As Assembly In assemblies
            If Not (excludeGlobalTypes AndAlso found.GlobalAssemblyCache) Then
                types.AddRange(found.GetExportedTypes().Where(Function(t) baseType Is Nothing OrElse baseType.IsAssignableFrom(t)))
            End If
        Next
        Return types
    End Function

End Class
