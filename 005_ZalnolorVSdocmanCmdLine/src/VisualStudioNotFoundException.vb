''' <summary>
''' The message names the IDE and, when extra information was given, appends it on a new line.
''' </summary>
Public Class VisualStudioNotFoundException
    Inherits ApplicationException

    Private version As String
    Private additionalInfo As String = Nothing

    Public Sub New(ByVal vsVersion As String)
        version = vsVersion
    End Sub

    Public Sub New(ByVal vsVersion As String, ByVal additionalInformation As String)
        version = vsVersion
        additionalInfo = additionalInformation
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Dim returnValue As String

            returnValue = "The " & version & " couldn't be found or started."

            If additionalInfo Is Nothing = False Then
                returnValue &= vbCrLf & additionalInfo
            End If

            Return returnValue
        End Get
    End Property

End Class
