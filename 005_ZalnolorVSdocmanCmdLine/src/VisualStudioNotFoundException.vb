''' <summary>
''' Raised when a Visual Studio version cannot be created or started; its Message is built from the
''' IDE name plus optional extra information.
''' </summary>
Public Class VisualStudioNotFoundException
    Inherits ApplicationException

    Private ideName As String
    Private additionalInfo As String = Nothing

    Public Sub New(ByVal name As String)
        ideName = name
    End Sub

    Public Sub New(ByVal name As String, ByVal additionalInformation As String)
        ideName = name
        additionalInfo = additionalInformation
    End Sub

    Public Overrides ReadOnly Property Message() As String
        Get
            Dim returnValue As String

            returnValue = "The " & ideName & " couldn't be found or started."

            ' Extra information, when given, follows the main sentence on a new line.
            If additionalInfo Is Nothing = False Then
                returnValue &= vbCrLf & additionalInfo
            End If

            Return returnValue
        End Get
    End Property

End Class
