' Stand-in for DevExpress (no registry serves it): button, group, panels, split container and checked list.
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors

	Public Class SimpleButton
		Inherits Button
	End Class

	Public Class GroupControl
		Inherits GroupBox
	End Class

	Public Class XtraScrollEventArgs
		Inherits ScrollEventArgs

		Public Sub New(type As ScrollEventType, newValue As Integer, orientation As ScrollOrientation)
			MyBase.New(type, newValue, orientation)
		End Sub
	End Class

	Public Delegate Sub XtraScrollEventHandler(sender As Object, e As XtraScrollEventArgs)

	Public Class PanelControl
		Inherits Panel
		Implements ISupportInitialize

		Private _Border As BorderStyles

		Public Shadows Event Scroll As XtraScrollEventHandler

		Public Sub New()
			MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		End Sub

		Public Shadows Property BorderStyle As BorderStyles
			Get
				Return _Border
			End Get
			Set(value As BorderStyles)
				_Border = value
				' Any style other than NoBorder is drawn as a single fixed line here. DevExpress
				' paints each border style differently.
				MyBase.BorderStyle = If(value = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
			End Set
		End Property

		Protected Overrides Sub OnScroll(se As ScrollEventArgs)
			MyBase.OnScroll(se)
			RaiseEvent Scroll(Me, New XtraScrollEventArgs(se.Type, se.NewValue, se.ScrollOrientation))
		End Sub

		Private Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Private Sub EndInit() Implements ISupportInitialize.EndInit
		End Sub
	End Class

	' A CheckedListBox of CheckedListBoxItems; ItemCheck is raised once the item's CheckState has changed.
	Public Class CheckedListBoxControl
		Inherits CheckedListBox
		Implements ISupportInitialize

		Private _UpdateCount As Integer
		Private _Syncing As Boolean

		Public Shadows Event ItemCheck As Controls.ItemCheckEventHandler

		Public Sub New()
			CheckOnClick = True
			Items.OnChanged = AddressOf SyncItems
		End Sub

		Public Shadows ReadOnly Property Items As New CheckedListBoxItemCollection()

		Public Shadows Sub BeginUpdate()
			_UpdateCount += 1
			MyBase.BeginUpdate()
		End Sub

		Public Shadows Sub EndUpdate()
			If _UpdateCount > 0 Then _UpdateCount -= 1
			SyncItems()
			MyBase.EndUpdate()
		End Sub

		Private Sub SyncItems()
			If _UpdateCount > 0 Then Return
			Dim selected As Integer = SelectedIndex
			_Syncing = True
			Try
				MyBase.Items.Clear()
				For Each item As CheckedListBoxItem In Items
					SetItemCheckState(MyBase.Items.Add(item), item.CheckState)
				Next
				If selected < MyBase.Items.Count Then SelectedIndex = selected
			Finally
				_Syncing = False
			End Try
		End Sub

		Protected Overrides Sub OnItemCheck(ice As System.Windows.Forms.ItemCheckEventArgs)
			MyBase.OnItemCheck(ice)
			If _Syncing OrElse ice.Index >= Items.Count Then Return
			If Not Items(ice.Index).Enabled Then
				ice.NewValue = ice.CurrentValue
				Return
			End If
			Items(ice.Index).CheckState = ice.NewValue
			RaiseEvent ItemCheck(Me, New Controls.ItemCheckEventArgs(ice.Index, ice.NewValue))
		End Sub

		Private Sub BeginInit() Implements ISupportInitialize.BeginInit
			BeginUpdate()
		End Sub

		Private Sub EndInit() Implements ISupportInitialize.EndInit
			EndUpdate()
		End Sub
	End Class

	Public Enum SplitPanelVisibility
		Both
		Panel1
		Panel2
	End Enum

	' One side of a SplitContainerControl; ShowCaption paints Text as a caption on top.
	Public Class SplitGroupPanel
		Inherits Panel

		Private _ShowCaption As Boolean

		Public Shadows Property BorderStyle As BorderStyles

		Public Property ShowCaption As Boolean
			Get
				Return _ShowCaption
			End Get
			Set(value As Boolean)
				_ShowCaption = value
				Padding = New Padding(0, If(value, Font.Height + 6, 0), 0, 0)
				Invalidate()
			End Set
		End Property

		Protected Overrides Sub OnPaint(e As PaintEventArgs)
			MyBase.OnPaint(e)
			If Not _ShowCaption Then Return
			Using bold As New Font(Font, FontStyle.Bold)
				TextRenderer.DrawText(e.Graphics, Text, bold, New Point(3, 3), ForeColor)
			End Using
		End Sub
	End Class

	' A SplitContainer of two SplitGroupPanels; Horizontal puts them side by side, SplitterPosition is Panel1's size.
	Public Class SplitContainerControl
		Inherits SplitContainer
		Implements ISupportInitialize

		Private _Visibility As SplitPanelVisibility
		Private _Pending As Integer = -1

		Public Sub New()
			FixedPanel = FixedPanel.Panel1
			MyBase.Panel1.Controls.Add(Panel1)
			MyBase.Panel2.Controls.Add(Panel2)
		End Sub

		Public Shadows ReadOnly Property Panel1 As New SplitGroupPanel() With {.Dock = DockStyle.Fill}
		Public Shadows ReadOnly Property Panel2 As New SplitGroupPanel() With {.Dock = DockStyle.Fill}

		Public Property Horizontal As Boolean
			Get
				Return Orientation = Orientation.Vertical
			End Get
			Set(value As Boolean)
				Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
				ApplyPosition()
			End Set
		End Property

		' Kept until the control is large enough to take it.
		Public Property SplitterPosition As Integer
			Get
				Return If(_Pending >= 0, _Pending, SplitterDistance)
			End Get
			Set(value As Integer)
				_Pending = value
				ApplyPosition()
			End Set
		End Property

		Public Property PanelVisibility As SplitPanelVisibility
			Get
				Return _Visibility
			End Get
			Set(value As SplitPanelVisibility)
				_Visibility = value
				Panel1Collapsed = False
				Panel2Collapsed = value = SplitPanelVisibility.Panel1
				Panel1Collapsed = value = SplitPanelVisibility.Panel2
			End Set
		End Property

		Private Sub ApplyPosition()
			Dim room As Integer = If(Orientation = Orientation.Vertical, Width, Height) - SplitterWidth - Panel2MinSize
			If _Pending < Panel1MinSize OrElse _Pending > room Then Return
			Try
				SplitterDistance = _Pending
				_Pending = -1
			Catch ex As Exception
			End Try
		End Sub

		Protected Overrides Sub OnSizeChanged(e As EventArgs)
			MyBase.OnSizeChanged(e)
			ApplyPosition()
		End Sub

		Private Sub InitBegin() Implements ISupportInitialize.BeginInit
		End Sub

		Private Sub InitEnd() Implements ISupportInitialize.EndInit
			ApplyPosition()
		End Sub
	End Class

End Namespace
