' Stand-in for the vendor's WinForms layout control, its groups and items, as the settings form's
' designer builds them. When the designer ends its setup (EndInit), the control lays the root
' group out with plain Windows Forms parts: each item's control at the item's place with its
' caption on its left (or above it), a bordered group as a GroupBox, the tabbed group as a
' TabControl with one page per group. Controls no shown item places (hidden items) stay hidden.
' Sizes, constraints, tool tips and appearance are kept and not used.
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    ''' <summary>
    ''' The layout is built once, when EndInit walks the item tree from Root. Place and PlaceItems
    ''' call each other: groups become host controls, and each nested group's items are placed
    ''' inside the area its parent gave it.
    ''' </summary>
    Public Enum TextAlignModeItem
        CustomSize
        AutoSize
    End Enum

    Public Enum SizeConstraintsType
        Custom
    End Enum

    Public Class BaseLayoutItem
        Implements ISupportInitialize

        Public Property Name As String
        Public Property Text As String = ""
        Public Property CustomizationFormText As String
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True
        Public Property TextAlignMode As TextAlignModeItem
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property AllowHotTrack As Boolean
        Public ReadOnly Property AppearanceItemCaption As New AppearanceObject

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutItemToolTipOptions
        Public Property IconAllowHtmlString As DefaultBoolean
        Public Property IconImmediateToolTip As Boolean
        Public Property IconToolTip As String
        Public Property IconToolTipIconType As ToolTipIconType
        Public Property IconToolTipTitle As String
        Public Property ImmediateToolTip As Boolean
    End Class

    ''' <summary>A control with its caption (Text).</summary>
    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Public Property Control As Control
        Public Property Image As Image
        Public Property TextLocation As Locations
        Public Property TextToControlDistance As Integer = 5
        Public ReadOnly Property OptionsToolTip As New LayoutItemToolTipOptions
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
    End Class

    ''' <summary>A caption alone.</summary>
    Public Class SimpleLabelItem
        Inherits BaseLayoutItem
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New List(Of BaseLayoutItem)
        Public Property CaptionImage As Image
        Public Property EnableIndentsWithoutBorders As DefaultBoolean
        Public Property GroupBordersVisible As Boolean = True
    End Class

    Public Class TabPageAppearance
        Public ReadOnly Property Header As New AppearanceObject
        Public ReadOnly Property HeaderActive As New AppearanceObject
        Public ReadOnly Property HeaderHotTracked As New AppearanceObject
        Public ReadOnly Property PageClient As New AppearanceObject
    End Class

    ''' <summary>Groups shown one at a time, as tab pages.</summary>
    Public Class TabbedControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property TabPages As New List(Of BaseLayoutItem)
        Public Property SelectedTabPage As LayoutControlGroup
        Public Property SelectedTabPageIndex As Integer
        Public Property HeaderAutoFill As DefaultBoolean
        Public ReadOnly Property AppearanceTabPage As New TabPageAppearance
    End Class

    Public Class CustomizationFormOptions
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize

        Public Sub New()
            AutoScroll = True
        End Sub

        Public Property Root As LayoutControlGroup
        Public ReadOnly Property HiddenItems As New List(Of BaseLayoutItem)
        Public Property AllowCustomization As Boolean
        Public ReadOnly Property OptionsCustomizationForm As New CustomizationFormOptions

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' Unlike DevExpress, which lays items out again as the control resizes, the bounds set
        ''' from here stay fixed afterwards.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each c As Control In Controls
                c.Visible = False
            Next
            If Root IsNot Nothing Then Place(Root, Me, New Rectangle(Point.Empty, Root.Size))
        End Sub

        ' A group's items keep the designer's places, moved in from the edges of the area they get.
        Private Shared Sub PlaceItems(items As List(Of BaseLayoutItem), host As Control, area As Rectangle)
            Dim w = 0, h = 0
            For Each it In items
                w = Math.Max(w, it.Location.X + it.Size.Width)
                h = Math.Max(h, it.Location.Y + it.Size.Height)
            Next
            Dim m = Math.Max(0, (area.Width - w) \ 2)
            Dim dx = area.X + m, dy = area.Y + Math.Min(m, Math.Max(0, area.Height - h))
            For Each it In items
                Place(it, host, New Rectangle(it.Location.X + dx, it.Location.Y + dy, it.Size.Width, it.Size.Height))
            Next
        End Sub

        Private Shared Sub Place(item As BaseLayoutItem, host As Control, r As Rectangle)
            Dim inner = Rectangle.Inflate(r, -2, -2)
            If TypeOf item Is LayoutControlGroup Then
                Dim g = DirectCast(item, LayoutControlGroup)
                If g.GroupBordersVisible Then
                    Dim box As New GroupBox With {.Text = If(g.TextVisible, g.Text, ""), .Bounds = r}
                    host.Controls.Add(box)
                    PlaceItems(g.Items, box, box.DisplayRectangle)
                Else
                    PlaceItems(g.Items, host, r)
                End If
            ElseIf TypeOf item Is TabbedControlGroup Then
                Dim t = DirectCast(item, TabbedControlGroup)
                Dim tabs As New TabControl With {.Bounds = r}
                host.Controls.Add(tabs)
                For Each g As LayoutControlGroup In t.TabPages
                    Dim page As New TabPage(g.Text.Replace("&", "&&")) With {.AutoScroll = True}
                    tabs.TabPages.Add(page)
                    PlaceItems(g.Items, page, New Rectangle(Point.Empty, tabs.DisplayRectangle.Size))
                Next
                ' Only the index picks the page: SelectedTabPage is never read here, whereas
                ' DevExpress selects the page it is set to.
                tabs.SelectedIndex = t.SelectedTabPageIndex
            ElseIf TypeOf item Is SimpleLabelItem Then
                host.Controls.Add(New Label With {.Text = item.Text, .Bounds = inner})
            ElseIf TypeOf item Is LayoutControlItem AndAlso DirectCast(item, LayoutControlItem).Control IsNot Nothing Then
                Dim it = DirectCast(item, LayoutControlItem)
                Dim c = it.Control
                host.Controls.Add(c)
                c.Visible = True
                If Not it.TextVisible OrElse it.Text = "" Then
                    c.Bounds = inner
                ElseIf it.TextLocation = Locations.Top Then
                    Dim th = it.TextSize.Height + it.TextToControlDistance
                    host.Controls.Add(New Label With {.Text = it.Text, .AutoEllipsis = True, .Bounds = New Rectangle(inner.X, inner.Y, inner.Width, th)})
                    c.Bounds = New Rectangle(inner.X, inner.Y + th, inner.Width, inner.Height - th)
                Else
                    Dim tw = If(it.TextSize.Width > 0, it.TextSize.Width, TextRenderer.MeasureText(it.Text, host.Font).Width)
                    Dim cx = tw + it.TextToControlDistance
                    c.Bounds = New Rectangle(inner.X + cx, inner.Y, inner.Width - cx, inner.Height)
                    host.Controls.Add(New Label With {.Text = it.Text, .AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft, .Bounds = New Rectangle(inner.X, c.Top, tw, c.Height)})
                End If
            End If
        End Sub
    End Class

End Namespace
