' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' BaseItem is a non-visual item (a tab, a box of the tab strip); the control that shows it
' listens to its Changed event. SubItemsCollection holds items in the order they were added.

Imports System.Collections.ObjectModel

Namespace DevComponents.DotNetBar

    ''' <summary>A named item with a text that can be hidden or disabled. Not a Control.</summary>
    Public Class BaseItem
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True

        ''' <summary>Raised when Text, Visible or Enabled changes, so an owner can redraw it.</summary>
        Friend Event Changed As EventHandler

        Public Property Name As String = ""

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If value = _text Then Return
                _text = value
                OnChanged()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If value = _visible Then Return
                _visible = value
                OnChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                If value = _enabled Then Return
                _enabled = value
                OnChanged()
            End Set
        End Property

        Protected Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Overrides Function ToString() As String
            Return If(_text <> "", _text, Name)
        End Function
    End Class

    ''' <summary>A list of items; index = order of Add/AddRange. Raises Changed on every edit.</summary>
    Public Class SubItemsCollection
        Inherits Collection(Of BaseItem)

        Friend Event Changed As EventHandler

        Public Sub AddRange(items As BaseItem())
            If items Is Nothing Then Return
            For Each it In items
                MyBase.InsertItem(Count, it)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BaseItem)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BaseItem)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The close/menu box of a tab strip (design-time only: never shown here).</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Public ReadOnly Property CloseBox As New BaseItem()
        Public ReadOnly Property MenuBox As New BaseItem()
        Public ReadOnly Property SubItems As New SubItemsCollection()
    End Class

    ''' <summary>Background settings of a LabelX or tile (stored only).</summary>
    Public Class ElementStyle
        Public Property CornerType As eCornerType = eCornerType.Square
    End Class

End Namespace
