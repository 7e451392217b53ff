' Stand-in for the DevExpress XtraBars library: a BarManager that builds each of its bars as a
' WinForms ToolStrip (the status bar as a StatusStrip) inside the form's matching dock control.
' Items show their Caption, appearance colours and fonts, Visibility and Spring sizing, and follow
' later changes at once; a sub item opens a drop-down of its links; a click raises ItemClick.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraBars

    ''' <summary>
    ''' Only Always and Never exist here, whereas DevExpress also has visibility values that show an
    ''' item only while customizing or only at run time.
    ''' </summary>
    Public Enum BarItemVisibility
        Always
        Never
    End Enum

    Public Enum BarStaticItemSize
        None
        Content
        Spring
    End Enum

    <Flags>
    Public Enum BarCanDockStyle
        Left = 1
        Top = 2
        Right = 4
        Bottom = 8
    End Enum

    Public Enum BarDockStyle
        None
        Left
        Top
        Right
        Bottom
    End Enum

    ''' <summary>
    ''' This stub has only None and PaintStyle. DevExpress defines more user-define flags for a
    ''' link.
    ''' </summary>
    <Flags>
    Public Enum BarLinkUserDefines
        None = 0
        PaintStyle = 1
    End Enum

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem

        Public Sub New(Item As BarItem)
            Me.Item = Item
        End Sub
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>A list with AddRange, as the designer fills it.</summary>
    Public Class BarList(Of T)
        Inherits Collection(Of T)

        Public Sub AddRange(Items As T())
            For Each i In Items
                Add(i)
            Next
        End Sub
    End Class

    Public Class BarAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
    End Class

    ''' <summary>One link of a bar or sub menu to an item; BeginGroup puts a separator before it.</summary>
    Public Class LinkPersistInfo
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property BeginGroup As Boolean
        Public ReadOnly Property UserDefine As BarLinkUserDefines
        Public ReadOnly Property KeyTip As String

        Public Sub New(Item As BarItem)
            Me.Item = Item
        End Sub

        Public Sub New(Item As BarItem, BeginGroup As Boolean)
            Me.Item = Item
            Me.BeginGroup = BeginGroup
        End Sub

        Public Sub New(UserDefine As BarLinkUserDefines, Item As BarItem, KeyTip As String, BeginGroup As Boolean)
            Me.New(Item, BeginGroup)
            Me.UserDefine = UserDefine
            Me.KeyTip = KeyTip
        End Sub
    End Class

    Public MustInherit Class BarItem
        Private mCaption As String = ""
        Private mVisibility As BarItemVisibility = BarItemVisibility.Always
        Public Property Id As Integer
        Public Property Name As String
        Public ReadOnly Property ItemAppearance As New BarAppearances
        Public ReadOnly Property ItemInMenuAppearance As New BarAppearances
        Public Property Manager As BarManager
        Public Event ItemClick As ItemClickEventHandler
        ''' <summary>Raised on any change that the built strip item shows.</summary>
        Friend Event Changed As EventHandler

        Protected Sub New()
            AddHandler ItemAppearance.Normal.Changed, AddressOf OnChanged
            AddHandler ItemInMenuAppearance.Normal.Changed, AddressOf OnChanged
        End Sub

        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(value As String)
                mCaption = value : OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return mVisibility
            End Get
            Set(value As BarItemVisibility)
                mVisibility = value : OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub OnChanged(sender As Object, e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Friend Sub OnItemClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
        End Sub
    End Class

    Public Class BarStaticItem
        Inherits BarItem
        Public Property Border As BorderStyles = BorderStyles.Default
        Public Property TextAlignment As StringAlignment = StringAlignment.Near
        Public Property AutoSize As BarStaticItemSize = BarStaticItemSize.Content
        Public Property Size As Size
        ''' <summary>The fixed width used when AutoSize is None.</summary>
        Public Property Width As Integer
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarSubItem
        Inherits BarItem
        Public ReadOnly Property LinksPersistInfo As New BarList(Of LinkPersistInfo)
    End Class

    ''' <summary>Recorded only; the built strip has no grip, close box or customization anyway.</summary>
    Public Class BarOptions
        Public Property AllowQuickCustomization As Boolean = True
        Public Property DisableClose As Boolean
        Public Property DisableCustomization As Boolean
        Public Property DrawDragBorder As Boolean = True
        Public Property UseWholeRow As Boolean
    End Class

    Public Class Bar
        Public Property BarName As String
        Public Property Text As String
        Public Property CanDockStyle As BarCanDockStyle
        ''' <summary>
        ''' DockCol, DockRow and CanDockStyle are only stored. BuildBar fills each bar into its
        ''' side's dock control without ordering, whereas DevExpress uses them to arrange the bars
        ''' within a dock and to limit where one can be dragged.
        ''' </summary>
        Public Property DockCol As Integer
        Public Property DockRow As Integer
        Public Property DockStyle As BarDockStyle = BarDockStyle.Top
        Public ReadOnly Property BarAppearance As New BarAppearances
        Public ReadOnly Property OptionsBar As New BarOptions
        Public ReadOnly Property LinksPersistInfo As New BarList(Of LinkPersistInfo)
    End Class

    ''' <summary>A strip along one edge of the form that holds the bars docked there.</summary>
    Public Class BarDockControl
        Inherits Panel
        Public Property Manager As BarManager
    End Class

    ''' <summary>
    ''' Builds its bars on the Form at EndInit: each bar becomes a strip filling the dock control
    ''' on the bar's side (one is made when the form has none).
    ''' </summary>
    Public Class BarManager
        Inherits Component
        Implements ISupportInitialize

        Public ReadOnly Property Bars As New BarList(Of Bar)
        Public ReadOnly Property DockControls As New BarList(Of BarDockControl)
        Public ReadOnly Property Items As New BarList(Of BarItem)
        Public Property Form As Control
        Public Property MaxItemId As Integer
        Public Property StatusBar As Bar
        ''' <summary>
        ''' This is only stored; in DevExpress it lets the user customize the bars at run time.
        ''' </summary>
        Public Property AllowCustomization As Boolean = True

        Public Sub New(Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' Bars are built only here, once. A bar, link or item added after EndInit never shows,
        ''' whereas DevExpress shows bars and links that are added at run time.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each i In Items
                i.Manager = Me
            Next
            If Form Is Nothing Then Return
            For Each b In Bars
                BuildBar(b)
            Next
        End Sub

        Private Sub BuildBar(b As Bar)
            Dim side As DockStyle = DockStyle.Top
            Select Case b.DockStyle
                Case BarDockStyle.Left : side = DockStyle.Left
                Case BarDockStyle.Right : side = DockStyle.Right
                Case BarDockStyle.Bottom : side = DockStyle.Bottom
            End Select
            Dim host As BarDockControl = DockControls.FirstOrDefault(Function(d) d.Dock = side)
            If host Is Nothing Then
                host = New BarDockControl With {.Manager = Me, .Dock = side}
                DockControls.Add(host)
                Form.Controls.Add(host)
            End If
            Dim strip As ToolStrip
            If b Is StatusBar Then
                strip = New StatusStrip With {.SizingGrip = False}
            Else
                strip = New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden}
            End If
            strip.Dock = DockStyle.Fill
            strip.Font = b.BarAppearance.Normal.GetFont(strip.Font)
            For Each l In b.LinksPersistInfo
                AddLink(strip.Items, l, False, side = DockStyle.Bottom)
            Next
            host.Controls.Add(strip)
            If host.Height = 0 Then host.Height = strip.PreferredSize.Height
        End Sub

        ''' <summary>Adds the link's item, after a separator that shows while the item shows when BeginGroup is set.</summary>
        Private Sub AddLink(Items As ToolStripItemCollection, l As LinkPersistInfo, inMenu As Boolean, opensUp As Boolean)
            If l.BeginGroup AndAlso Items.Count > 0 Then
                Dim sep As New ToolStripSeparator With {.Available = l.Item.Visibility <> BarItemVisibility.Never}
                AddHandler l.Item.Changed, Sub() sep.Available = l.Item.Visibility <> BarItemVisibility.Never
                Items.Add(sep)
            End If
            Items.Add(MakeItem(l.Item, inMenu, opensUp))
        End Sub

        Private Function MakeItem(item As BarItem, inMenu As Boolean, opensUp As Boolean) As ToolStripItem
            Dim tsi As ToolStripItem
            Dim subItem = TryCast(item, BarSubItem)
            If subItem IsNot Nothing Then
                Dim dd As ToolStripDropDownItem = If(inMenu, New ToolStripMenuItem, CType(New ToolStripDropDownButton, ToolStripDropDownItem))
                If opensUp AndAlso Not inMenu Then
                    ' A bar at the bottom opens its menus upwards, clear of the bar.
                    dd.DropDownDirection = ToolStripDropDownDirection.AboveRight
                    AddHandler dd.DropDownOpened, Sub()
                                                      Dim p = dd.Owner.PointToScreen(dd.Bounds.Location)
                                                      dd.DropDown.Location = New Point(p.X, p.Y - dd.DropDown.Height)
                                                  End Sub
                End If
                For Each l In subItem.LinksPersistInfo
                    AddLink(dd.DropDownItems, l, True, opensUp)
                Next
                tsi = dd
            ElseIf inMenu Then
                tsi = New ToolStripMenuItem
            ElseIf TypeOf item Is BarStaticItem Then
                tsi = New ToolStripStatusLabel
            Else
                tsi = New ToolStripButton
            End If
            ShowItem(item, tsi, inMenu, False)
            AddHandler item.Changed, Sub() ShowItem(item, tsi, inMenu, False)
            If inMenu Then
                ' In a menu the hovered appearance shows while the pointer is over the item.
                AddHandler tsi.MouseEnter, Sub() ShowItem(item, tsi, inMenu, True)
                AddHandler tsi.MouseLeave, Sub() ShowItem(item, tsi, inMenu, False)
            End If
            If subItem Is Nothing Then AddHandler tsi.Click, Sub() item.OnItemClick()
            Return tsi
        End Function

        Private Shared Sub ShowItem(item As BarItem, tsi As ToolStripItem, inMenu As Boolean, hovered As Boolean)
            tsi.Text = item.Caption
            tsi.Available = item.Visibility <> BarItemVisibility.Never
            Dim look = If(inMenu, item.ItemInMenuAppearance, item.ItemAppearance)
            look.Normal.ApplyTo(tsi)
            ' Only the hovered font is used here, and only for menu items. DevExpress also applies
            ' the hovered colours, and on bar items too, as well as the Pressed appearance, which
            ' this stub never reads.
            If hovered Then tsi.Font = look.Hovered.GetFont(tsi.Font)
            Dim s = TryCast(item, BarStaticItem)
            Dim lbl = TryCast(tsi, ToolStripStatusLabel)
            If s Is Nothing OrElse lbl Is Nothing Then Return
            lbl.TextAlign = If(s.TextAlignment = StringAlignment.Center, ContentAlignment.MiddleCenter,
                               If(s.TextAlignment = StringAlignment.Far, ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft))
            lbl.Spring = s.AutoSize = BarStaticItemSize.Spring
            lbl.AutoSize = s.AutoSize <> BarStaticItemSize.None
            If s.AutoSize = BarStaticItemSize.None Then lbl.Width = s.Width
            lbl.BorderSides = If(s.Border = BorderStyles.NoBorder, ToolStripStatusLabelBorderSides.None, ToolStripStatusLabelBorderSides.All)
            lbl.BorderStyle = Border3DStyle.SunkenOuter
        End Sub
    End Class

End Namespace
