' Stand-in for DevExpress (no registry serves it): appearances, the image collection and shared enums.
Imports System.Drawing.Drawing2D

Namespace DevExpress.Utils

	Public Enum DefaultBoolean
		[True]
		[False]
		[Default]
	End Enum

	Public Enum HorzAlignment
		[Default]
		Near
		Center
		Far
	End Enum

	Public Class AppearanceObject
		Public Property BackColor As Color
		Public Property BackColor2 As Color
		Public Property BorderColor As Color
		Public Property ForeColor As Color
		Public Property GradientMode As LinearGradientMode
		Public Property HAlignment As HorzAlignment
		Private _Font As Font

		Public Property Font As Font
			Get
				Return If(_Font, Control.DefaultFont)
			End Get
			Set(value As Font)
				_Font = value
			End Set
		End Property

		Friend ReadOnly Property HasFont As Boolean
			Get
				Return _Font IsNot Nothing
			End Get
		End Property

		Public ReadOnly Property FontHeight As Integer
			Get
				Return Font.Height
			End Get
		End Property

		Public Sub Assign(source As AppearanceObject)
			BackColor = source.BackColor : BackColor2 = source.BackColor2 : BorderColor = source.BorderColor
			ForeColor = source.ForeColor : GradientMode = source.GradientMode : HAlignment = source.HAlignment : _Font = source._Font
		End Sub
	End Class

	Public Class AppearanceObjectEx
		Inherits AppearanceObject
	End Class

	' What a designer reads from resources for ImageCollection.ImageStream; nothing is decoded from it.
	<Serializable()>
	Public Class ImageCollectionStreamer
	End Class

	Public Class ImageCollection
		Inherits Component
		Implements ISupportInitialize

		Public Sub New()
		End Sub

		Public Sub New(container As IContainer)
			If container IsNot Nothing Then container.Add(Me)
		End Sub

		Public ReadOnly Property Images As New List(Of Image)
		''' <summary>
		''' Setting it leaves Images unchanged in this stub, unlike DevExpress, where the stream's
		''' images are loaded into the collection.
		''' </summary>
		Public Property ImageStream As ImageCollectionStreamer

		Private Sub BeginInit() Implements ISupportInitialize.BeginInit
		End Sub

		Private Sub EndInit() Implements ISupportInitialize.EndInit
		End Sub
	End Class

End Namespace
