' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' StyleManager and its Metro colour parameters: design-time settings that are only stored.

Imports System.ComponentModel
Imports System.Drawing

Namespace DevComponents.DotNetBar

    ''' <summary>A component holding the application's style; it changes nothing here.</summary>
    Public Class StyleManager
        Inherits Component

        Public Sub New()
        End Sub

        ''' <summary>Adds itself to the form's component container, as the designer expects.</summary>
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ManagerStyle As eStyle = eStyle.Metro
        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables

    ''' <summary>Canvas and base colour of the Metro colour scheme (stored only).</summary>
    Public Class MetroColorGeneratorParameters
        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub

        Public Property CanvasColor As Color
        Public Property BaseColor As Color
    End Class

End Namespace
