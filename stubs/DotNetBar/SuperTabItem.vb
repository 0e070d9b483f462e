' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' A tab of a SuperTabControl (an item, not a Control), its page panel, and the event data of
' SuperTabControl.SelectedTabChanged.

Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    ''' <summary>A tab: its header shows Text and Image; AttachedControl is the page it shows.</summary>
    Public Class SuperTabItem
        Inherits BaseItem

        ''' <summary>The page (normally a SuperTabControlPanel) shown while this tab is selected.</summary>
        Public Property AttachedControl As Control
        Public Property GlobalItem As Boolean
        Public Property Image As Image
    End Class

    ''' <summary>The page of a tab: a plain Panel that knows its tab.</summary>
    Public Class SuperTabControlPanel
        Inherits Panel

        Public Property TabItem As SuperTabItem
        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle = eDotNetBarStyle.Metro
    End Class

    ''' <summary>Data of SelectedTabChanged: the tab left and the tab now selected (either may be Nothing).</summary>
    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs

        Public Sub New(oldValue As BaseItem, newValue As BaseItem)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub

        Public ReadOnly Property OldValue As BaseItem
        Public ReadOnly Property NewValue As BaseItem
    End Class

End Namespace
