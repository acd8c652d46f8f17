''' <summary>
''' A professional tool strip renderer that leaves out the line drawn along the bottom of a tool
''' strip. Drop-down menus keep their border.
''' </summary>
Public Class ToolStripProfessionalRendererNoStrip
    Inherits ToolStripProfessionalRenderer

    Public Sub New(ByVal table As ProfessionalColorTable)
        MyBase.New(table)
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As ToolStripRenderEventArgs)
        If TypeOf e.ToolStrip Is ToolStripDropDown Then
            MyBase.OnRenderToolStripBorder(e)
        End If
    End Sub

End Class
