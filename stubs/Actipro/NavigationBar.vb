' Stand-in for the commercial Actipro UIStudio navigation bar, which no package registry serves:
' a plain Windows Forms control that shows the selected pane under a header, with a button a pane
' at the bottom. Clicking an enabled pane's button selects it and raises SelectionChanged.
Imports System.ComponentModel
Imports ActiproSoftware.Drawing

Namespace UIStudio.NavigationBar

    ''' <summary>
    ''' A pane of the navigation bar: the controls shown while it is selected.
    ''' </summary>
    Public Class NavigationPane
        Inherits Panel

        Public Property Key As String
        Public Property LargeImage As Image
        Public Property SmallImage As Image

    End Class

    ''' <summary>
    ''' A bar of panes, one shown at a time. The first pane added is selected.
    ''' </summary>
    Public Class NavigationBar
        Inherits Control
        Implements ISupportInitialize

        Private Const HeaderHeight As Integer = 25
        Private Const ButtonHeight As Integer = 32

        Private _selectedPane As NavigationPane

        Public Event SelectionChanged As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        ''' <summary>The largest number of pane buttons; this stand-in shows a button for every pane.</summary>
        Public Property MaximumBarButtonCount As Integer
        Public Property Renderer As Office2003NavigationBarRenderer

        ''' <summary>
        ''' The pane shown. Setting another pane hides the others and raises SelectionChanged.
        ''' </summary>
        Public Property SelectedPane() As NavigationPane
            Get
                Return _selectedPane
            End Get
            Set(ByVal value As NavigationPane)
                If value Is _selectedPane Then Return
                _selectedPane = value
                For Each pane As NavigationPane In GetPanes()
                    pane.Visible = pane Is value
                Next
                PerformLayout()
                Invalidate()
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Private Function GetPanes() As List(Of NavigationPane)
            Return Controls.OfType(Of NavigationPane)().ToList()
        End Function

        Private Function GetButtonBounds(ByVal index As Integer, ByVal count As Integer) As Rectangle
            Return New Rectangle(1, Height - 1 - (count - index) * ButtonHeight, Width - 2, ButtonHeight)
        End Function

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim pane As NavigationPane = TryCast(e.Control, NavigationPane)
            If pane Is Nothing Then Return
            If _selectedPane Is Nothing Then
                SelectedPane = pane
            Else
                pane.Visible = False
            End If
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If _selectedPane IsNot Nothing Then
                Dim buttonsTop As Integer = GetButtonBounds(0, GetPanes().Count).Top
                _selectedPane.Bounds = New Rectangle(1, HeaderHeight, Width - 2, Math.Max(0, buttonsTop - HeaderHeight))
            End If
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim panes As List(Of NavigationPane) = GetPanes()
            For i As Integer = 0 To panes.Count - 1
                If panes(i).Enabled AndAlso GetButtonBounds(i, panes.Count).Contains(e.Location) Then SelectedPane = panes(i)
            Next
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g As Graphics = e.Graphics
            BackgroundFill.Paint(g, Renderer?.NavigationPaneDefaultBackgroundFill, ClientRectangle, SystemColors.Control)

            Dim header As New Rectangle(0, 0, Width, HeaderHeight)
            BackgroundFill.Paint(g, Renderer?.NavigationBarHeaderBackgroundFill, header, SystemColors.ControlDark)
            Using boldFont As New Font(Font, FontStyle.Bold)
                If _selectedPane IsNot Nothing Then
                    TextRenderer.DrawText(g, _selectedPane.Text, If(Renderer?.NavigationBarHeaderFont, boldFont), New Rectangle(6, 0, Width - 6, HeaderHeight),
                        Color.White, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                End If

                Dim panes As List(Of NavigationPane) = GetPanes()
                For i As Integer = 0 To panes.Count - 1
                    Dim pane As NavigationPane = panes(i)
                    Dim bounds As Rectangle = GetButtonBounds(i, panes.Count)
                    If pane Is _selectedPane Then
                        BackgroundFill.Paint(g, Renderer?.NavigationPaneDefaultButtonPressedBackgroundFill, bounds, SystemColors.ControlLight)
                    End If
                    g.DrawLine(SystemPens.ControlDark, bounds.Left, bounds.Top, bounds.Right, bounds.Top)
                    If pane.LargeImage IsNot Nothing Then
                        g.DrawImage(pane.LargeImage, New Rectangle(bounds.Left + 6, bounds.Top + 4, ButtonHeight - 8, ButtonHeight - 8))
                    End If
                    TextRenderer.DrawText(g, pane.Text, boldFont, New Rectangle(bounds.Left + ButtonHeight + 4, bounds.Top, bounds.Width - ButtonHeight - 4, bounds.Height),
                        If(pane.Enabled, SystemColors.ControlText, SystemColors.GrayText), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
                Next
            End Using
            g.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        End Sub

    End Class

End Namespace
