''' <summary>
''' Maps names of dependency property metadata options to their documentation cref and display
''' label. The table below fixes the known options, and FindMatchingOptions picks every entry whose
''' option name occurs in a given enum text. Callers get the matches back in table order, whatever
''' order the names have in the input.
''' </summary>
Friend Class FrameworkMetadataOptions

    ''' <summary>
    ''' One table row. EnumName is the text searched for, Cref is the documentation member id, and
    ''' Label is the text shown; for the data-binding entry, EnumName and Label differ.
    ''' </summary>
    Public Structure DpMetadataOptionInfo
        Friend EnumName As String
        Friend Cref As String
        Friend Label As String
        Friend Sub New(ByVal optionEnumName As String, ByVal optionCref As String, ByVal optionLabel As String)
            Me.EnumName = optionEnumName
            Me.Cref = optionCref
            Me.Label = optionLabel
        End Sub
    End Structure

    ''' <summary>
    ''' Fixed lookup table; its order decides the order of FindMatchingOptions results.
    ''' </summary>
    Private Shared optionInfos() As DpMetadataOptionInfo =
        New DpMetadataOptionInfo() {
            New DpMetadataOptionInfo("AffectsMeasure", "P:System.Windows.FrameworkPropertyMetadata.AffectsMeasure", "AffectsMeasure"),
            New DpMetadataOptionInfo("AffectsArrange", "P:System.Windows.FrameworkPropertyMetadata.AffectsArrange", "AffectsArrange"),
            New DpMetadataOptionInfo("AffectsParentMeasure", "P:System.Windows.FrameworkPropertyMetadata.AffectsParentMeasure", "AffectsParentMeasure"),
            New DpMetadataOptionInfo("AffectsParentArrange", "P:System.Windows.FrameworkPropertyMetadata.AffectsParentArrange", "AffectsParentArrange"),
            New DpMetadataOptionInfo("AffectsRender", "P:System.Windows.FrameworkPropertyMetadata.AffectsRender", "AffectsRender"),
            New DpMetadataOptionInfo("Inherits", "P:System.Windows.FrameworkPropertyMetadata.Inherits", "Inherits"),
            New DpMetadataOptionInfo("OverridesInheritanceBehavior", "P:System.Windows.FrameworkPropertyMetadata.OverridesInheritanceBehavior", "OverridesInheritanceBehavior"),
            New DpMetadataOptionInfo("NotDataBindable", "P:System.Windows.FrameworkPropertyMetadata.IsNotDataBindable", "IsNotDataBindable"),
            New DpMetadataOptionInfo("BindsTwoWayByDefault", "P:System.Windows.FrameworkPropertyMetadata.BindsTwoWayByDefault", "BindsTwoWayByDefault"),
            New DpMetadataOptionInfo("Journal", "P:System.Windows.FrameworkPropertyMetadata.Journal", "Journal"),
            New DpMetadataOptionInfo("SubPropertiesDoNotAffectRender", "P:System.Windows.FrameworkPropertyMetadata.SubPropertiesDoNotAffectRender", "SubPropertiesDoNotAffectRender")
        }

    ''' <summary>
    ''' Returns at most one entry per table row, so a name repeated in enumField is still listed
    ''' once; text with no known name gives an empty list, and a null argument throws.
    ''' </summary>
    Friend Shared Function FindMatchingOptions(ByVal enumField As String) As List(Of DpMetadataOptionInfo)
        Dim res As New List(Of DpMetadataOptionInfo)
        For Each info In optionInfos
            ' Plain substring test, so "AffectsMeasure, AffectsRender" yields the AffectsMeasure
            ' and AffectsRender entries; "AffectsParentMeasure" alone does not match
            ' "AffectsMeasure" because the letters are not contiguous.
            If enumField.IndexOf(info.EnumName) >= 0 Then
                res.Add(info)
            End If
        Next
        Return res
    End Function
End Class
