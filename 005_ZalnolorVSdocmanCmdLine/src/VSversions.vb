''' <summary>
''' Selects which Visual Studio COM ProgID to start; latest uses the version-independent one.
''' </summary>
Friend Enum vsVersions
    vs2002 = 0
    vs2003 = 1
    vs2005 = 2
    vs2008 = 3
    vs2010 = 4
    vs2012 = 5
    vs2013 = 6
    vs2015 = 7
    latest = 8
End Enum
