Option Strict On
Option Explicit On



'''<summary>
'''  Vrací typovanou prostředku lokalizovaných řetězců atd.
'''</summary>
<Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module Resources2
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '''<summary>
    '''  Vrací instanci ResourceManager použitou touto třídou.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("VBdocmanNET.MyResources", GetType(Resources2).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Přepíše vlastnost CurrentUICulture aktuálního vlákna pro všechny
    '''  vyhledávání prostředků pomocí této třídy prostředků.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
End Module
