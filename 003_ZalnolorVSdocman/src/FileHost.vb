'''
''' <summary>
''' Converts texts and links when no template is loaded: texts stay as they are and a link
''' becomes its plain label, with no template markers.
''' </summary>
''' 
Friend Class FileHost
    Implements ITextConverter

    Public Function ConvertText(ByVal text As String) As String Implements ITextConverter.ConvertText
        Return text
    End Function

    Public Function ConvertItem(ByVal reference As DocReference) As String Implements ITextConverter.ConvertItem
        Return reference.Label
    End Function

End Class
