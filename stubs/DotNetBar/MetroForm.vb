' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' MetroForm is a plain Form; MetroTileFrame is a non-visual item whose settings are only stored
' (src/Form_CaltaTor.Designer.vb creates one as a local and never shows it).

Imports System.Windows.Forms

Namespace DevComponents.DotNetBar.Metro

    ''' <summary>The main form's base class: an ordinary Form, nothing added.</summary>
    Public Class MetroForm
        Inherits Form
    End Class

    ''' <summary>A tile frame item; it is never placed on a form here.</summary>
    Public Class MetroTileFrame
        Inherits BaseItem

        Public Property TileColor As eMetroTileColor = eMetroTileColor.Default
        Public ReadOnly Property TileStyle As New ElementStyle()
        Public Property TitleText As String = ""
    End Class

End Namespace
