''' <summary>
''' Wraps one reference, built from either a VSLangProj.Reference or a web site AssemblyReference,
''' and keeps the project and assembly path that each reports. LoadAssembly hands the loading to an
''' AssemblyRemoteLoader, whose calls run in the AppDomain where that loader object lives.
''' </summary>
Friend Class ProjectReference
    ' Visual studio project which contains this reference
    ReadOnly _project As EnvDTE.Project

    ' Path to referenced assembly
    ReadOnly _assemblyLocation As String

    Private ReadOnly m_webSiteReference As VsWebSite.AssemblyReference = Nothing

    Public ReadOnly Property Project() As EnvDTE.Project
        Get
            Return _project
        End Get
    End Property

    Public ReadOnly Property Path() As String
        Get
            Return _assemblyLocation
        End Get
    End Property

    Sub New(ByVal vsprojRef As VSLangProj.Reference)
        ' _project comes from SourceProject, and the path comes from the reference itself.
        _project = vsprojRef.SourceProject
        _assemblyLocation = vsprojRef.Path
    End Sub

    Sub New(ByVal webSiteRef As VsWebSite.AssemblyReference)
        _project = webSiteRef.ReferencedProject
        _assemblyLocation = webSiteRef.FullPath
        m_webSiteReference = webSiteRef
    End Sub

    Public Function LoadAssembly(ByVal loader As AssemblyRemoteLoader) As System.Reflection.Assembly
        ' Web site references try the strong name first, then the simple name; a zero Length
        ' converts to False, so when both are empty the call falls through to LoadFrom(Path).
        If m_webSiteReference Is Nothing = False Then
            If m_webSiteReference.StrongName.Length Then
                Return loader.Load(m_webSiteReference.StrongName)
            ElseIf m_webSiteReference.Name.Length Then
                Return loader.Load(m_webSiteReference.Name)
            End If
        End If
        Return loader.LoadFrom(Path)
    End Function


End Class

#Region "Assembly loader class"

''' <summary>
''' Loads assemblies. Being a MarshalByRefObject, it can be called across AppDomains.
''' </summary>
<Serializable()> _
Public Class AssemblyRemoteLoader
    Inherits MarshalByRefObject

    ''' <summary>
    ''' Loads an assembly from the specified file.
    ''' </summary>
    Public Function LoadFrom(ByVal assemblyFile As String) As System.Reflection.Assembly
        ' Loads by file path rather than by assembly display name.
        Return System.Reflection.Assembly.LoadFrom(assemblyFile)
    End Function

    Public Function Load(ByVal assemblyString As String) As System.Reflection.Assembly
        Return System.Reflection.Assembly.Load(assemblyString)
    End Function

End Class
#End Region
