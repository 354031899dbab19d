' Stand-in for DevExpress (no registry serves it): a bar manager showing its bars as tool strips, bar items and the popup container.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraBars

	Public Enum BarItemVisibility
		Always
		Never
		OnlyInCustomizing
		OnlyInRuntime
	End Enum

	Public Enum BarDockStyle
		None
		Left
		Top
		Right
		Bottom
	End Enum

	<Flags()>
	Public Enum BarCanDockStyle
		Floating = 1
		Left = 2
		Top = 4
		Right = 8
		Bottom = 16
		All = 31
	End Enum

	Public Enum BarButtonStyle
		[Default]
		Check
		DropDown
	End Enum

	<Flags()>
	Public Enum BarLinkUserDefines
		None = 0
		Caption = 1
		Glyph = 2
		PaintStyle = 4
	End Enum

	Public Enum BarItemPaintStyle
		Standard
		Caption
		CaptionInMenu
		CaptionGlyph
	End Enum

	Public Class BarShortcut
		Public Sub New(key As Keys)
			Me.Key = key
		End Sub

		Public ReadOnly Property Key As Keys
	End Class

	Public Class ItemClickEventArgs
		Inherits EventArgs

		Public Sub New(item As BarItem)
			Me.Item = item
		End Sub

		Public ReadOnly Property Item As BarItem
	End Class

	Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

	' A command shown as a tool strip item on each bar that links it; Hint, Glyph and ImageIndex apply when shown.
	Public Class BarItem
		Inherits Component

		Private ReadOnly _Views As New List(Of ToolStripItem)
		Private _Caption As String = ""
		Private _Enabled As Boolean = True
		Private _Visibility As BarItemVisibility
		Private _Manager As BarManager

		Public Event ItemClick As ItemClickEventHandler

		Public Property Id As Integer
		Public Property Name As String = ""
		Public Property ItemShortcut As BarShortcut
		Public Property Hint As String = ""
		Public Property Glyph As Image
		Public Property ImageIndex As Integer = -1

		Public Property Caption As String
			Get
				Return _Caption
			End Get
			Set(value As String)
				_Caption = If(value, "") : Refresh()
			End Set
		End Property

		Public Property Enabled As Boolean
			Get
				Return _Enabled
			End Get
			Set(value As Boolean)
				_Enabled = value : Refresh()
			End Set
		End Property

		Public Property Visibility As BarItemVisibility
			Get
				Return _Visibility
			End Get
			Set(value As BarItemVisibility)
				_Visibility = value : Refresh()
			End Set
		End Property

		Public Property Manager As BarManager
			Get
				Return _Manager
			End Get
			Set(value As BarManager)
				_Manager = value : Refresh()
			End Set
		End Property

		Friend ReadOnly Property IsVisible As Boolean
			Get
				Return _Visibility = BarItemVisibility.Always OrElse _Visibility = BarItemVisibility.OnlyInRuntime
			End Get
		End Property

		Friend Function CreateView(style As BarItemPaintStyle) As ToolStripItem
			_Views.RemoveAll(Function(v) v.Owner Is Nothing)
			Dim view As ToolStripItem = CreateToolItem()
			view.Tag = style
			_Views.Add(view)
			UpdateView(view)
			Return view
		End Function

		' What a click on the item does.
		Friend Overridable Sub PerformItemClick()
			RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
		End Sub

		Protected Overridable Function CreateToolItem() As ToolStripItem
			Dim button As New ToolStripButton()
			AddHandler button.Click, Sub(s, e) PerformItemClick()
			Return button
		End Function

		Protected Overridable Sub UpdateView(view As ToolStripItem)
			Dim images As ImageCollection = If(_Manager Is Nothing, Nothing, TryCast(_Manager.Images, ImageCollection))
			Dim image As Image = Glyph
			If image Is Nothing AndAlso images IsNot Nothing AndAlso ImageIndex >= 0 AndAlso ImageIndex < images.Images.Count Then image = images.Images(ImageIndex)
			view.Text = _Caption
			view.ToolTipText = Hint
			view.Image = image
			view.Enabled = _Enabled
			view.Visible = IsVisible
			Select Case CType(view.Tag, BarItemPaintStyle)
				Case BarItemPaintStyle.CaptionGlyph : view.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
				Case BarItemPaintStyle.Standard : view.DisplayStyle = If(image Is Nothing, ToolStripItemDisplayStyle.Text, ToolStripItemDisplayStyle.Image)
				' CaptionInMenu falls here and shows the caption only, whereas DevExpress shows
				' such a link's glyph on a bar and keeps its caption for menus.
				Case Else : view.DisplayStyle = ToolStripItemDisplayStyle.Text
			End Select
		End Sub

		Protected Sub Refresh()
			For Each view As ToolStripItem In _Views
				If view.Owner IsNot Nothing Then UpdateView(view)
			Next
		End Sub
	End Class

	' Check style toggles Down before ItemClick; DropDown style with a DropDownControl opens it from the arrow.
	Public Class BarButtonItem
		Inherits BarItem

		Private _Down As Boolean

		Public Property ButtonStyle As BarButtonStyle
		Public Property DropDownControl As PopupControlContainer

		Public Property Down As Boolean
			Get
				Return _Down
			End Get
			Set(value As Boolean)
				_Down = value : Refresh()
			End Set
		End Property

		Friend Overrides Sub PerformItemClick()
			If ButtonStyle = BarButtonStyle.Check Then Down = Not Down
			MyBase.PerformItemClick()
		End Sub

		Protected Overrides Function CreateToolItem() As ToolStripItem
			If ButtonStyle <> BarButtonStyle.DropDown OrElse DropDownControl Is Nothing Then Return MyBase.CreateToolItem()
			Dim button As New ToolStripSplitButton() With {.DropDown = DropDownControl.DropDown}
			AddHandler button.DropDownOpening, Sub(s, e) DropDownControl.MoveIntoDropDown()
			AddHandler button.ButtonClick, Sub(s, e) PerformItemClick()
			Return button
		End Function

		Protected Overrides Sub UpdateView(view As ToolStripItem)
			MyBase.UpdateView(view)
			If TypeOf view Is ToolStripButton Then DirectCast(view, ToolStripButton).Checked = _Down
		End Sub
	End Class

	Public Class BarStaticItem
		Inherits BarItem

		''' <summary>
		''' Border is stored but never read, so the label is drawn without the border DevExpress
		''' draws for it.
		''' </summary>
		Public Property Border As BorderStyles
		Public Property TextAlignment As StringAlignment

		Protected Overrides Function CreateToolItem() As ToolStripItem
			Dim align As ContentAlignment() = {ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight}
			Return New ToolStripLabel() With {.TextAlign = align(TextAlignment)}
		End Function
	End Class

	Public Class LinkPersistInfo
		Public Sub New(item As BarItem)
			Me.Item = item
		End Sub

		Public Sub New(userDefine As BarLinkUserDefines, item As BarItem, keyTip As String, beginGroup As Boolean, mostRecentlyUsed As Boolean, visible As Boolean, width As Integer, caption As String, paintStyle As BarItemPaintStyle)
			Me.Item = item : Me.BeginGroup = beginGroup : Me.Visible = visible
			' Only the PaintStyle user define is honoured; keyTip, mostRecentlyUsed, width and
			' caption are dropped, unlike DevExpress, which applies a user-defined caption to the
			' link.
			If (userDefine And BarLinkUserDefines.PaintStyle) <> 0 Then Me.PaintStyle = paintStyle
		End Sub

		Public Property Item As BarItem
		Public Property BeginGroup As Boolean
		Public Property Visible As Boolean = True
		Public Property PaintStyle As BarItemPaintStyle
	End Class

	Public Class BarOptions
		''' <summary>
		''' None of these options is read anywhere in this stub, so AllowQuickCustomization = False
		''' changes nothing here, while in DevExpress it hides the bar's quick-customization button.
		''' </summary>
		Public Property AllowQuickCustomization As Boolean = True
		Public Property DrawDragBorder As Boolean = True
		Public Property UseWholeRow As Boolean
	End Class

	' A bar: a ToolStrip of the items linked in LinksPersistInfo, docked by its manager.
	Public Class Bar
		Inherits Component

		Friend ReadOnly Strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden}

		Public Sub New()
			LinksPersistInfo.OnChanged = AddressOf Rebuild
		End Sub

		Public ReadOnly Property LinksPersistInfo As New NotifyingCollection(Of LinkPersistInfo)()
		Public ReadOnly Property OptionsBar As New BarOptions()
		Public Property BarName As String = ""
		''' <summary>
		''' DockCol, DockRow and CanDockStyle are never read. Bars on one edge are placed by the
		''' order they are added to its dock control, not by row and column as in DevExpress.
		''' </summary>
		Public Property DockCol As Integer
		Public Property DockRow As Integer
		Public Property DockStyle As BarDockStyle = BarDockStyle.Top
		Public Property CanDockStyle As BarCanDockStyle = BarCanDockStyle.All
		Public Property Manager As BarManager

		Public Property Text As String
			Get
				Return Strip.Text
			End Get
			Set(value As String)
				Strip.Text = value
			End Set
		End Property

		Friend Sub Rebuild()
			Strip.Items.Clear()
			For Each link As LinkPersistInfo In LinksPersistInfo
				If link.Item Is Nothing OrElse Not link.Visible Then Continue For
				If link.BeginGroup AndAlso Strip.Items.Count > 0 Then Strip.Items.Add(New ToolStripSeparator())
				Strip.Items.Add(link.Item.CreateView(link.PaintStyle))
			Next
		End Sub

		Protected Overrides Sub Dispose(disposing As Boolean)
			If disposing Then Strip.Dispose()
			MyBase.Dispose(disposing)
		End Sub
	End Class

	' The strip along one edge of the form holding the bars docked there.
	Public Class BarDockControl
		Inherits Control

		Friend Sub Fit()
			Dim vertical As Boolean = Dock = DockStyle.Left OrElse Dock = DockStyle.Right
			Dim total As Integer = 0
			For Each c As Control In Controls
				total += If(vertical, c.PreferredSize.Width, c.PreferredSize.Height)
			Next
			If vertical Then Width = total Else Height = total
		End Sub
	End Class

	' Shows its bars on Form in the dock controls (made when none are given) and runs item shortcuts from the form's KeyDown.
	Public Class BarManager
		Inherits Component
		Implements ISupportInitialize

		Private _Form As Control
		Private _Images As Object
		Private _Init As Integer
		Private _Laying As Boolean

		Public Sub New()
			Bars.OnChanged = AddressOf Changed
			Items.OnChanged = AddressOf Changed
			DockControls.OnChanged = AddressOf Changed
		End Sub

		Public Sub New(container As IContainer)
			MyClass.New()
			If container IsNot Nothing Then container.Add(Me)
		End Sub

		Public ReadOnly Property Bars As New NotifyingCollection(Of Bar)()
		Public ReadOnly Property Items As New NotifyingCollection(Of BarItem)()
		Public ReadOnly Property DockControls As New NotifyingCollection(Of BarDockControl)()
		Public Property MaxItemId As Integer
		''' <summary>
		''' StatusBar is never read here. Such a bar is placed only by its own DockStyle, unlike
		''' DevExpress, which treats it as the form's status bar.
		''' </summary>
		Public Property StatusBar As Bar

		Public Property Images As Object
			Get
				Return _Images
			End Get
			Set(value As Object)
				_Images = value : Changed()
			End Set
		End Property

		Public Property Form As Control
			Get
				Return _Form
			End Get
			Set(value As Control)
				If _Form IsNot Nothing Then RemoveHandler _Form.KeyDown, AddressOf FormKeyDown
				_Form = value
				If _Form IsNot Nothing Then AddHandler _Form.KeyDown, AddressOf FormKeyDown
				If TypeOf _Form Is Form Then DirectCast(_Form, Form).KeyPreview = True
				Changed()
			End Set
		End Property

		Private Sub Changed()
			If _Laying Then Return
			For Each item As BarItem In Items
				If item.Manager IsNot Me Then item.Manager = Me
			Next
			For Each b As Bar In Bars
				b.Manager = Me
			Next
			If _Form Is Nothing OrElse _Init > 0 Then Return
			_Laying = True
			Try
				Dim sides As DockStyle() = {DockStyle.Top, DockStyle.Bottom, DockStyle.Left, DockStyle.Right}
				If DockControls.Count = 0 Then
					For Each side As DockStyle In sides
						DockControls.Add(New BarDockControl())
					Next
				End If
				For i As Integer = 0 To DockControls.Count - 1
					DockControls(i).Dock = sides(i Mod 4)
					If DockControls(i).Parent Is Nothing Then _Form.Controls.Add(DockControls(i))
				Next
				For Each b As Bar In Bars
					' None and Top both land in the top dock, so a bar with DockStyle None is
					' docked here, where DevExpress would leave it floating.
					Dim side As DockStyle = If(b.DockStyle = BarDockStyle.Bottom, DockStyle.Bottom, If(b.DockStyle = BarDockStyle.Left, DockStyle.Left, If(b.DockStyle = BarDockStyle.Right, DockStyle.Right, DockStyle.Top)))
					Dim host As BarDockControl = DockControls.FirstOrDefault(Function(dc) dc.Dock = side)
					If host Is Nothing Then Continue For
					b.Rebuild()
					Dim vertical As Boolean = side = DockStyle.Left OrElse side = DockStyle.Right
					b.Strip.LayoutStyle = If(vertical, ToolStripLayoutStyle.VerticalStackWithOverflow, ToolStripLayoutStyle.HorizontalStackWithOverflow)
					b.Strip.Dock = If(vertical, DockStyle.Left, DockStyle.Top)
					If b.Strip.Parent IsNot host Then host.Controls.Add(b.Strip)
				Next
				For Each dc As BarDockControl In DockControls
					dc.Fit()
				Next
			Finally
				_Laying = False
			End Try
		End Sub

		Private Sub FormKeyDown(sender As Object, e As KeyEventArgs)
			For Each item As BarItem In Items
				If item.ItemShortcut IsNot Nothing AndAlso item.ItemShortcut.Key = e.KeyData AndAlso item.Enabled AndAlso item.IsVisible Then
					e.Handled = True
					item.PerformItemClick()
					Return
				End If
			Next
		End Sub

		Private Sub BeginInit() Implements ISupportInitialize.BeginInit
			_Init += 1
		End Sub

		Private Sub EndInit() Implements ISupportInitialize.EndInit
			If _Init > 0 Then _Init -= 1
			Changed()
		End Sub

		Protected Overrides Sub Dispose(disposing As Boolean)
			If disposing AndAlso _Form IsNot Nothing Then RemoveHandler _Form.KeyDown, AddressOf FormKeyDown
			MyBase.Dispose(disposing)
		End Sub
	End Class

	' A panel that a drop-down bar button shows; raises Popup as it opens and CloseUp as it closes.
	Public Class PopupControlContainer
		Inherits XtraEditors.PanelControl

		Private _DropDown As ToolStripDropDown

		Public Event Popup As EventHandler
		Public Event CloseUp As EventHandler

		Public Sub New()
		End Sub

		Public Sub New(container As IContainer)
			If container IsNot Nothing Then container.Add(Me)
		End Sub

		Public Property Manager As BarManager

		' The drop-down hosting this container, made on first use.
		Friend ReadOnly Property DropDown As ToolStripDropDown
			Get
				If _DropDown Is Nothing Then
					_DropDown = New ToolStripDropDown()
					AddHandler _DropDown.Opening, Sub(s, e) RaiseEvent Popup(Me, EventArgs.Empty)
					AddHandler _DropDown.Closed, Sub(s, e) RaiseEvent CloseUp(Me, EventArgs.Empty)
				End If
				Return _DropDown
			End Get
		End Property

		' Moves the container into its drop-down as it first opens: until then it stays on its form and is
		' scaled with it, and in the drop-down it keeps the form's font and the size it was scaled to.
		Friend Sub MoveIntoDropDown()
			If DropDown.Items.Count > 0 Then Return
			If Parent IsNot Nothing Then
				Font = Parent.Font
				Parent.Controls.Remove(Me)
			End If
			Visible = True
			DropDown.Items.Add(New ToolStripControlHost(Me) With {.AutoSize = False, .Size = Size, .Margin = Padding.Empty})
		End Sub
	End Class

End Namespace
