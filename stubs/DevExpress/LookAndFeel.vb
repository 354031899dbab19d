' Stand-in for DevExpress (no registry serves it): look-and-feel settings; they hold a style and skin name, no skin is drawn.
Namespace DevExpress.LookAndFeel

	Public Enum LookAndFeelStyle
		Flat
		UltraFlat
		Style3D
		Office2003
		Skin
	End Enum

	Public Interface ISupportLookAndFeel
		ReadOnly Property IgnoreChildren As Boolean
		ReadOnly Property LookAndFeel As UserLookAndFeel
	End Interface

	' Raises StyleChanged when its style or skin changes; one that uses the default also when Default changes.
	Public Class UserLookAndFeel
		Private Shared ReadOnly _All As New List(Of WeakReference)
		Private Shared _Default As UserLookAndFeel
		Private _Style As LookAndFeelStyle = LookAndFeelStyle.Flat
		Private _SkinName As String = ""
		Private _UseDefault As Boolean = True
		Private _UseXP As Boolean

		Public Event StyleChanged As EventHandler

		Public Sub New(owner As Object)
			Me.Owner = owner
			SyncLock _All
				_All.RemoveAll(Function(w) Not w.IsAlive)
				_All.Add(New WeakReference(Me))
			End SyncLock
		End Sub

		Public Shared ReadOnly Property [Default] As UserLookAndFeel
			Get
				If _Default Is Nothing Then _Default = New UserLookAndFeel(Nothing)
				Return _Default
			End Get
		End Property

		Public ReadOnly Property Owner As Object

		''' <summary>
		''' Returns this object's own skin name even when UseDefaultLookAndFeel is true, unlike
		''' DevExpress, which reports the default look and feel's skin in that case.
		''' </summary>
		Public ReadOnly Property ActiveSkinName As String
			Get
				Return _SkinName
			End Get
		End Property

		Public Property Style As LookAndFeelStyle
			Get
				Return _Style
			End Get
			Set(value As LookAndFeelStyle)
				If _Style <> value Then _Style = value : OnStyleChanged()
			End Set
		End Property

		Public Property UseDefaultLookAndFeel As Boolean
			Get
				Return _UseDefault
			End Get
			Set(value As Boolean)
				If _UseDefault <> value Then _UseDefault = value : OnStyleChanged()
			End Set
		End Property

		Public Property UseWindowsXPTheme As Boolean
			Get
				Return _UseXP
			End Get
			Set(value As Boolean)
				If _UseXP <> value Then _UseXP = value : OnStyleChanged()
			End Set
		End Property

		Public Sub SetSkinStyle(skinName As String)
			If _Style = LookAndFeelStyle.Skin AndAlso _SkinName = skinName Then Return
			_Style = LookAndFeelStyle.Skin
			_SkinName = If(skinName, "")
			OnStyleChanged()
		End Sub

		Private Sub Raise()
			RaiseEvent StyleChanged(Me, EventArgs.Empty)
		End Sub

		Private Sub OnStyleChanged()
			Raise()
			If Me IsNot _Default Then Return
			Dim followers As New List(Of UserLookAndFeel)
			SyncLock _All
				For Each w As WeakReference In _All
					Dim f As UserLookAndFeel = TryCast(w.Target, UserLookAndFeel)
					If f IsNot Nothing AndAlso f IsNot Me AndAlso f.UseDefaultLookAndFeel Then followers.Add(f)
				Next
			End SyncLock
			For Each f As UserLookAndFeel In followers
				f.Raise()
			Next
		End Sub
	End Class

End Namespace
