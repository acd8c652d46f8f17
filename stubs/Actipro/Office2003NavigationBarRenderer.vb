' Stand-in for the renderer of the commercial Actipro UIStudio navigation bar, which no package
' registry serves. Its members are plain properties that keep what they are given; the stand-in
' controls paint with them.
Imports ActiproSoftware.Drawing

Namespace UIStudio.NavigationBar

    Public Class Office2003NavigationBarRenderer

        ''' <param name="colorScheme">The color scheme; this stand-in paints with system colors
        ''' wherever no fill is set.</param>
        Public Sub New(ByVal colorScheme As WindowsColorSchemeType)
        End Sub

        ''' <summary>The border of a content panel; Nothing gives the default border.</summary>
        Public Property NavigationBarBorder As SimpleBorder
        Public Property NavigationBarHeaderBackgroundFill As BackgroundFill
        Public Property NavigationBarHeaderFont As Font
        Public Property NavigationBarPanelBackgroundFill As BackgroundFill
        Public Property NavigationBarSubHeaderBackgroundFill As BackgroundFill
        Public Property NavigationBarSubHeaderFont As Font
        Public Property NavigationPaneDefaultBackgroundFill As BackgroundFill
        Public Property NavigationPaneDefaultButtonHotBackgroundFill As BackgroundFill
        Public Property NavigationPaneDefaultButtonHotPressedBackgroundFill As BackgroundFill
        Public Property NavigationPaneDefaultButtonPressedBackgroundFill As BackgroundFill

        Public Sub ResetNavigationBarBorder()
            NavigationBarBorder = Nothing
        End Sub

    End Class

End Namespace
