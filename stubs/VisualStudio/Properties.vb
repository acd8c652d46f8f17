' Stand-in for Visual Studio: the named properties of a solution, project or project item, read
' only. Only the members that the project calls do work; every other member throws
' NotImplementedException.

''' <summary>
''' Properties found by name, or 1-based. A name that isn't there fails, as in Visual Studio.
''' </summary>
Public Class Properties
    Implements EnvDTE.Properties

    Private ReadOnly m_parent As Object
    Private ReadOnly m_properties As New List(Of [Property])

    Friend Sub New(ByVal parent As Object, ByVal values As IDictionary(Of String, Object))
        m_parent = parent
        For Each pair As KeyValuePair(Of String, Object) In values
            m_properties.Add(New [Property](Me, pair.Key, pair.Value))
        Next
    End Sub

    Public Function Item(ByVal index As Object) As EnvDTE.Property Implements EnvDTE.Properties.Item
        If TypeOf index Is String Then
            Dim found As [Property] = m_properties.Find(Function(p) String.Equals(p.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then
                Throw New ArgumentException("There is no property " & CStr(index) & ".")
            End If
            Return found
        End If
        Return m_properties(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements EnvDTE.Properties.GetEnumerator, System.Collections.IEnumerable.GetEnumerator
        Return m_properties.GetEnumerator()
    End Function

    ''' <summary>
    ''' In Visual Studio this returns the DTE object; this stub throws NotImplementedException.
    ''' </summary>
    Public ReadOnly Property Application As Object Implements EnvDTE.Properties.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As Object Implements EnvDTE.Properties.Parent
        Get
            Return m_parent
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements EnvDTE.Properties.Count
        Get
            Return m_properties.Count
        End Get
    End Property

    ''' <summary>
    ''' Visual Studio returns the top-level DTE object here; this stub throws instead.
    ''' </summary>
    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Properties.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class

Public Class [Property]
    Implements EnvDTE.Property

    Private ReadOnly m_collection As Properties
    Private ReadOnly m_name As String
    Private ReadOnly m_value As Object

    Friend Sub New(ByVal collection As Properties, ByVal name As String, ByVal value As Object)
        m_collection = collection
        m_name = name
        m_value = value
    End Sub

    Public Sub let_Value(ByVal lppvReturn As Object) Implements EnvDTE.Property.let_Value
        Throw New NotImplementedException()
    End Sub

    Public Property Value As Object Implements EnvDTE.Property.Value
        Get
            Return m_value
        End Get
        Set(value As Object)
            ' Setting a value always throws in this stub, while Visual Studio stores the value of
            ' a property that can be written.
            Throw New NotImplementedException()
        End Set
    End Property

    Public Property IndexedValue(ByVal Index1 As Object, Optional ByVal Index2 As Object = Nothing, Optional ByVal Index3 As Object = Nothing, Optional ByVal Index4 As Object = Nothing) As Object Implements EnvDTE.Property.IndexedValue
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    Public ReadOnly Property NumIndices As Short Implements EnvDTE.Property.NumIndices
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Application As Object Implements EnvDTE.Property.Application
        Get
            Throw New NotImplementedException()
        End Get
    End Property

    Public ReadOnly Property Parent As EnvDTE.Properties Implements EnvDTE.Property.Parent
        Get
            Return m_collection
        End Get
    End Property

    Public ReadOnly Property Name As String Implements EnvDTE.Property.Name
        Get
            Return m_name
        End Get
    End Property

    Public ReadOnly Property Collection As EnvDTE.Properties Implements EnvDTE.Property.Collection
        Get
            Return m_collection
        End Get
    End Property

    Public Property [Object] As Object Implements EnvDTE.Property.Object
        Get
            Throw New NotImplementedException()
        End Get
        Set(value As Object)
            Throw New NotImplementedException()
        End Set
    End Property

    ''' <summary>
    ''' Throws here; Visual Studio gives the top-level DTE object.
    ''' </summary>
    Public ReadOnly Property DTE As EnvDTE.DTE Implements EnvDTE.Property.DTE
        Get
            Throw New NotImplementedException()
        End Get
    End Property

End Class
