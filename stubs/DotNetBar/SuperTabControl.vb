' Stand-in for the DotNetBar library (plain WinForms controls), written for CaltaTor.
' SuperTabControl: a strip of plain buttons on top (one per tab, in the order of Tabs.AddRange)
' and, below it, the page of the selected tab filling the rest. Pages are added with
' Controls.Add; which page belongs to which tab comes from SuperTabItem.AttachedControl (or
' SuperTabControlPanel.TabItem). Pages of no tab stay hidden.
'   - SelectedTabIndex counts Tabs; a value set before the tabs exist is kept and applied when
'     they come (the designer sets it before Tabs.AddRange).
'   - Tabs(i).Visible = False hides the header; Tabs(i).Enabled = False makes it unclickable
'     (code may still select it).
'   - SelectedTabChanged fires on every change, from a click or from code, but not between
'     BeginInit and EndInit. A handler may set SelectedTabIndex again; nested changes raise
'     their own event, down to a fixed depth (MaxEventDepth) after which only the index changes.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevComponents.DotNetBar

    Public Class SuperTabControl
        Inherits Control
        Implements ISupportInitialize

        Private Const MaxEventDepth As Integer = 8
        Private Const StripHeight As Integer = 30

        Private ReadOnly _strip As New FlowLayoutPanel()
        Private ReadOnly _tabs As New SubItemsCollection()
        Private _selected As Integer = -1      ' index into Tabs, -1 = none
        Private _requested As Integer = 0      ' wanted index while the tabs do not exist yet
        Private _initializing As Boolean
        Private _eventDepth As Integer
        Private _tabFont As Font
        Private _selectedTabFont As Font

        Public Event SelectedTabChanged As EventHandler(Of SuperTabStripSelectedTabChangedEventArgs)

        Public Sub New()
            _strip.Dock = DockStyle.Top
            _strip.Height = StripHeight
            _strip.WrapContents = False
            _strip.Margin = Padding.Empty
            _strip.Padding = New Padding(2, 2, 2, 0)
            Controls.Add(_strip)
            AddHandler _tabs.Changed, AddressOf Tabs_Changed
        End Sub

        ''' <summary>The tabs, in header order; Tabs(i) is the tab of SelectedTabIndex = i.</summary>
        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return _tabs
            End Get
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return If(_selected >= 0, _selected, _requested)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _tabs.Count Then
                    SelectIndex(value)
                Else
                    _requested = value
                End If
            End Set
        End Property

        ''' <summary>The selected tab, or Nothing.</summary>
        Public ReadOnly Property SelectedTab As SuperTabItem
            Get
                If _selected < 0 OrElse _selected >= _tabs.Count Then Return Nothing
                Return TryCast(_tabs(_selected), SuperTabItem)
            End Get
        End Property

        ' ---- design-time settings, stored only (TabFont/SelectedTabFont also style the headers) ----
        Public ReadOnly Property ControlBox As New SuperTabControlBox()
        Public Property CloseButtonOnTabsAlwaysDisplayed As Boolean
        Public Property FixedTabSize As Size
        Public Property ReorderTabsEnabled As Boolean
        Public Property TabVerticalSpacing As Integer
        Public Property TabAlignment As eTabStripAlignment = eTabStripAlignment.Top
        Public Property TabStyle As eSuperTabStyle
        Public Property ImageAlignment As ImageAlignment = ImageAlignment.MiddleLeft

        Public Property TabFont As Font
            Get
                Return _tabFont
            End Get
            Set(value As Font)
                _tabFont = value
                RefreshStrip()
            End Set
        End Property

        Public Property SelectedTabFont As Font
            Get
                Return _selectedTabFont
            End Get
            Set(value As Font)
                _selectedTabFont = value
                RefreshStrip()
            End Set
        End Property

        ' ---- ISupportInitialize ----
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            ApplyRequested()
            RefreshStrip()
            ShowSelectedPage()
        End Sub

        ' ---- selection ----
        Private Sub SelectIndex(index As Integer)
            If index = _selected Then Return
            Dim oldItem As BaseItem = If(_selected >= 0 AndAlso _selected < _tabs.Count, _tabs(_selected), Nothing)
            _selected = index
            _requested = index
            RefreshStrip()
            ShowSelectedPage()
            If _initializing OrElse _eventDepth >= MaxEventDepth Then Return
            _eventDepth += 1
            Try
                RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(oldItem, _tabs(index)))
            Finally
                _eventDepth -= 1
            End Try
        End Sub

        ''' <summary>When no valid tab is selected, selects the remembered index (or the first tab).</summary>
        Private Sub ApplyRequested()
            If _selected >= 0 AndAlso _selected < _tabs.Count Then Return
            If _tabs.Count = 0 Then
                _selected = -1
                Return
            End If
            _selected = -1
            SelectIndex(If(_requested >= 0 AndAlso _requested < _tabs.Count, _requested, 0))
        End Sub

        Private Sub Tabs_Changed(sender As Object, e As EventArgs)
            For Each item In _tabs
                RemoveHandler item.Changed, AddressOf Item_Changed
                AddHandler item.Changed, AddressOf Item_Changed
            Next
            RefreshStrip()
            ApplyRequested()
            ShowSelectedPage()
        End Sub

        Private Sub Item_Changed(sender As Object, e As EventArgs)
            RefreshStrip()
        End Sub

        ''' <summary>The page of a tab: its AttachedControl, else a panel whose TabItem is the tab.</summary>
        Private Function PageOf(item As BaseItem) As Control
            Dim tab = TryCast(item, SuperTabItem)
            If tab Is Nothing Then Return Nothing
            If tab.AttachedControl IsNot Nothing Then Return tab.AttachedControl
            For Each c As Control In Controls
                Dim p = TryCast(c, SuperTabControlPanel)
                If p IsNot Nothing AndAlso p.TabItem Is tab Then Return p
            Next
            Return Nothing
        End Function

        ''' <summary>Shows the selected tab's page (filling the area under the strip), hides all others.</summary>
        Private Sub ShowSelectedPage()
            Dim page As Control = If(_selected >= 0 AndAlso _selected < _tabs.Count, PageOf(_tabs(_selected)), Nothing)
            For Each c As Control In Controls
                If c Is _strip Then Continue For
                c.Visible = (c Is page)
            Next
            If page IsNot Nothing AndAlso page.Parent Is Me Then page.BringToFront()
        End Sub

        ''' <summary>Lays out strip and page once there is a window (the designer resumes layout
        ''' with ResumeLayout(False), which drops the pending layout).</summary>
        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If e.Control Is _strip Then Return
            e.Control.Dock = DockStyle.Fill
            ' The strip must come last in Controls so that docking gives it the top edge first.
            _strip.SendToBack()
            ShowSelectedPage()
        End Sub

        ' ---- header strip ----
        Private Sub RefreshStrip()
            _strip.SuspendLayout()
            Try
                While _strip.Controls.Count > _tabs.Count
                    Dim b = _strip.Controls(_strip.Controls.Count - 1)
                    _strip.Controls.Remove(b)
                    b.Dispose()
                End While
                While _strip.Controls.Count < _tabs.Count
                    Dim b As New Button()
                    b.FlatStyle = FlatStyle.Flat
                    b.AutoSize = True
                    b.Height = StripHeight - 4
                    b.Margin = New Padding(0, 0, 2, 0)
                    b.TextImageRelation = TextImageRelation.ImageBeforeText
                    b.ImageAlign = ContentAlignment.MiddleLeft
                    b.UseVisualStyleBackColor = False
                    AddHandler b.Click, AddressOf Header_Click
                    _strip.Controls.Add(b)
                End While
                For i = 0 To _tabs.Count - 1
                    Dim item = _tabs(i)
                    Dim b = CType(_strip.Controls(i), Button)
                    b.Tag = i
                    b.Text = item.Text
                    b.Visible = item.Visible
                    b.Enabled = item.Enabled
                    Dim tab = TryCast(item, SuperTabItem)
                    b.Image = If(tab IsNot Nothing, tab.Image, Nothing)
                    Dim isSelected = (i = _selected)
                    Dim f = If(isSelected, _selectedTabFont, _tabFont)
                    If f IsNot Nothing Then b.Font = f
                    b.ForeColor = ForeColor
                    b.BackColor = If(isSelected, ControlPaint.Light(BackColor), BackColor)
                Next
            Finally
                _strip.ResumeLayout()
            End Try
        End Sub

        Private Sub Header_Click(sender As Object, e As EventArgs)
            Dim i = CInt(CType(sender, Control).Tag)
            If i < _tabs.Count AndAlso _tabs(i).Enabled AndAlso _tabs(i).Visible Then SelectIndex(i)
        End Sub

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            _strip.BackColor = BackColor
            RefreshStrip()
        End Sub

        Protected Overrides Sub OnForeColorChanged(e As EventArgs)
            MyBase.OnForeColorChanged(e)
            RefreshStrip()
        End Sub
    End Class

End Namespace
