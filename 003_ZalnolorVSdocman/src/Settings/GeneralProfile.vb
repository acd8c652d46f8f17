Imports System.Configuration

Namespace Settings
    ''' <summary>
    ''' Class extends the Profile class and is used for additional data storage e.g. 'Tips of the day'.
    ''' </summary>
    Public Class GeneralProfile
        Inherits Profile

        Public Sub New()

        End Sub

#Region "Public methods"
        ''' <summary>
        ''' Adds the new property to the collection of all defined properties.
        ''' </summary>
        ''' <param name="prop">The instance of the SettingsPropertyValue class.</param>
        Public Sub AddProperty(ByVal prop As SettingsPropertyValue)
            ' The definition and its value are added together so the two collections stay in step.
            Me.Properties.Add(prop.Property)
            Me.PropertyValues.Add(prop)
        End Sub

        ''' <summary>
        ''' Adds the integer property to the collection of all defined properties.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <param name="propValue">The value of the property.</param>
        Public Sub AddProperty(ByVal propName As String, ByVal propValue As Integer)
            Dim p As New SettingsProperty(propName)

            p.PropertyType = GetType(Integer)
            ' The definition is added first so the indexer can then store the value under the same
            ' name.
            Me.Properties.Add(p)
            Me(propName) = propValue
        End Sub

        ''' <summary>
        ''' Adds the boolean property to the collection of all defined properties.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <param name="propValue">The value of the property.</param>
        Public Sub AddProperty(ByVal propName As String, ByVal propValue As Boolean)
            Dim p As New SettingsProperty(propName)

            p.PropertyType = GetType(Boolean)
            Me.Properties.Add(p)
            Me(propName) = propValue
        End Sub

        ''' <summary>
        ''' Adds the property of the defined type to the collection of all defined properties.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <param name="propType">The type of the property.</param>
        Public Sub AddProperty(ByVal propName As String, ByVal propType As Type, ByVal propValue As Object)
            ' propValue is not checked against propType.
            Dim p As New SettingsProperty(propName)

            p.PropertyType = propType
            Me.Properties.Add(p)
            Me(propName) = propValue
        End Sub

        ''' <summary>
        ''' Adds the property of the defined type to the collection of all defined properties.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <param name="propType">The type of the property.</param>
        Public Sub AddProperty(ByVal propName As String, ByVal propType As Type)
            ' The value stays Nothing, so GetIntegerProperty and GetBoolProperty throw for this
            ' name until a value is set.
            AddProperty(propName, propType, Nothing)
        End Sub

        ''' <summary>
        ''' Retrieves the value of the integer property.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <returns>The integer value of the property.</returns>
        Public Function GetIntegerProperty(ByVal propName As String) As Integer
            ' Nothing means "not set yet" and throws ArgumentException; a value of another type
            ' fails in CType instead.
            If Me(propName) Is Nothing Then
                Throw New ArgumentException("The " & propName & " property was not set yet.")
            Else
                Return CType(Me(propName), Integer)
            End If
        End Function

        ''' <summary>
        ''' Retrieves the value of the boolean property.
        ''' </summary>
        ''' <param name="propName">The name of the property.</param>
        ''' <returns>The boolean value of the property.</returns>
        Public Function GetBoolProperty(ByVal propName As String) As Boolean
            If Me(propName) Is Nothing Then
                Throw New ArgumentException("The " & propName & " property was not set yet.")
            Else
                Return CType(Me(propName), Boolean)
            End If
        End Function

        ''' <summary>
        ''' Nothing to reset, since all properties are added at run time through AddProperty.
        ''' </summary>
        Public Overrides Sub SetDefaultValues()
        End Sub

#End Region

    End Class
End Namespace
