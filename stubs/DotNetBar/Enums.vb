' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' The enumerations the designer files name. Only their names matter: the stand-in controls
' store these values and do not change their look by them.

Namespace DevComponents.DotNetBar

    ''' <summary>Visual style of a StyleManager (src/Form_CaltaTor.Designer.vb: eStyle.Metro).</summary>
    Public Enum eStyle
        Office2007Blue
        Office2010Blue
        Metro
    End Enum

    ''' <summary>Visual style of a panel (ColorSchemeStyle = eDotNetBarStyle.Metro).</summary>
    Public Enum eDotNetBarStyle
        Office2007
        Office2010
        Metro
    End Enum

    ''' <summary>Corner shape of a background style (BackgroundStyle.CornerType).</summary>
    Public Enum eCornerType
        Square
        Rounded
    End Enum

    ''' <summary>Side on which a SuperTabControl shows its tab strip (always shown on top here).</summary>
    Public Enum eTabStripAlignment
        Top
        Bottom
        Left
        Right
    End Enum

    ''' <summary>Look of a SuperTabControl's tabs (stored only).</summary>
    Public Enum eSuperTabStyle
        Office2007Document
        Office2010BackstageBlue
    End Enum

    ''' <summary>Where a tab shows its image relative to its text (stored only).</summary>
    Public Enum ImageAlignment
        MiddleLeft
        MiddleCenter
        MiddleRight
    End Enum

End Namespace

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>Colour of a MetroTileFrame (stored only).</summary>
    Public Enum eMetroTileColor
        [Default]
        Blue
    End Enum

End Namespace
