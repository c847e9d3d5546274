''' <summary>
''' Event data carrying the outline node an item action concerns.
''' </summary>
Public Class ItemActionEventArgs
	Inherits EventArgs

	Public Node As Data.IOutlineNode

	Public Sub New(ByVal Node As Data.IOutlineNode)
		Me.Node = Node
	End Sub

End Class
