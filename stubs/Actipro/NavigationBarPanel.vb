' Stand-in for the panel of the commercial Actipro UIStudio navigation bar, which no package
' registry serves: a plain Windows Forms panel with a header that shows its image and text.
Imports ActiproSoftware.Drawing

Namespace UIStudio.NavigationBar

    Public Enum NavigationBarPanelStyle
        ContentControl
        Page
        WinXP
    End Enum

    ''' <summary>
    ''' A panel with a header line that shows its image and text: the large header for the
    ''' ContentControl style, a sub-header for the others. Child controls are placed below it.
    ''' </summary>
    Public Class NavigationBarPanel
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Private Const HeaderHeight As Integer = 22

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Property Renderer As Office2003NavigationBarRenderer
        Public Property Style As NavigationBarPanelStyle
        Public Property Image As Image

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim isContent As Boolean = Style = NavigationBarPanelStyle.ContentControl
            Dim header As New Rectangle(0, 0, Width, HeaderHeight)

            BackgroundFill.Paint(e.Graphics, Renderer?.NavigationBarPanelBackgroundFill, ClientRectangle, BackColor)
            Dim font As Font
            Dim textColor As Color
            If isContent Then
                BackgroundFill.Paint(e.Graphics, Renderer?.NavigationBarHeaderBackgroundFill, header, SystemColors.ControlDark)
                font = Renderer?.NavigationBarHeaderFont
                textColor = Color.White
            Else
                BackgroundFill.Paint(e.Graphics, Renderer?.NavigationBarSubHeaderBackgroundFill, header, SystemColors.ControlLight)
                font = Renderer?.NavigationBarSubHeaderFont
                textColor = SystemColors.ControlText
            End If
            If font Is Nothing Then font = Me.Font

            Dim textLeft As Integer = 4
            If Image IsNot Nothing Then
                e.Graphics.DrawImage(Image, New Rectangle(4, (HeaderHeight - 16) \ 2, 16, 16))
                textLeft = 24
            End If
            TextRenderer.DrawText(e.Graphics, Text, font, New Rectangle(textLeft, 0, Width - textLeft, HeaderHeight), textColor,
                TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)

            If isContent Then
                Dim borderColor As Color = SystemColors.ControlDark
                If Renderer?.NavigationBarBorder IsNot Nothing Then borderColor = Renderer.NavigationBarBorder.Color
                Using pen As New Pen(borderColor)
                    e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
                End Using
            End If
        End Sub

    End Class

End Namespace
