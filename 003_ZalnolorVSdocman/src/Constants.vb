''' <summary>
''' Holds the GUID string that identifies the comment editor tool window.
''' </summary>
Public Class Constants

#Region "Constants"

    Public Const GUID_EDITOR_TOOL_WINDOW_PERSISTANCE_STRING As String = "77E72513-3DEA-4691-AEF5-925B4326EE78"

#End Region 'Constants

End Class
