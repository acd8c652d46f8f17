'''
''' <summary>
''' Converts texts and links for the default topic template.
''' </summary>
''' 
Friend Class LinkTextFormatter
    Implements ITextConverter

    ''' <summary>
    ''' Supplies the link formatting and display text used for each reference.
    ''' </summary>
    Private ReadOnly _template As TemplateExpander

    Public Sub New(ByVal template As TemplateExpander)
        _template = template
    End Sub

    '''
    ''' <summary>
    ''' The default template doesn't support formatted comments.
    ''' </summary>
    ''' 
    Public Function ConvertText(ByVal text As String) As String Implements ITextConverter.ConvertText
        Throw New NotImplementedException()
    End Function

    Public Function ConvertItem(ByVal reference As DocReference) As String Implements ITextConverter.ConvertItem

        Try

            ' Enumeration items are never linked: their label is only wrapped in the $b$ markers.
            If Not reference.Target Is Nothing AndAlso reference.Target.IsEnumItem Then Return "$b$" + reference.Label + "$bb$"

            ' A non-empty ResolvedLink is formatted with KeywordLinkStyle; if that gives no text,
            ' the label falls back to bold.
            If reference.ResolvedLink.Length > 0 Then
                Dim msdnLink As String = _template.GetFormattedLink(reference, _template.KeywordLinkStyle)
                If msdnLink.Length <> 0 Then
                    Return "$MSDNLS$" + msdnLink + "$MSDNLE$" + reference.Label + "$MSDNEL$"
                Else
                    Return "$b$" + reference.Label + "$bb$"
                End If
            End If

            Dim link As String = _template.GetDisplayText(reference)
            ' With a stripped prefix the display text is kept as it is, the Verbatim style uses
            ' the cref id, and any other style appends $SL$.
            If reference.PrefixStripped.Length <> 0 Then
            ElseIf (_template.KeywordLinkStyle = TopicNameResolver.LinkStyle.Verbatim) Then
                link = reference.UniqueCrefId
            Else
                link = link & "$SL$"
            End If
            Return "$LS$" & link & "$LE$" & reference.Label & "$EL$"

        Catch

            ' On any error the link part is left empty, but the label is still shown.
            Return "$LS$" + "$LE$" + reference.Label + "$EL$"

        End Try

    End Function

End Class
