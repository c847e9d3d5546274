Imports System.ComponentModel

''' <summary>
''' Neither constructor sets the inherited Cancel flag, so it starts False, and a handler sets it
''' True to ask for cancellation.
''' </summary>
<Serializable()> _
Public Class MergeItemEventArgs
	Inherits CancelEventArgs
	Public DataItem As IDataItem
	Public DataGroup As DataGroupEnum
	''' <summary>
	''' This constructor leaves DataGroup as Nothing.
	''' </summary>
	Public Sub New(ByVal dataItem As IDataItem)
		Me.DataItem = dataItem
	End Sub

	''' <summary>
	''' Both fields stay public and writable, so handlers can replace them after construction.
	''' </summary>
	Public Sub New(ByVal dataItem As IDataItem, ByVal DataGroup As DataGroupEnum)
		Me.DataItem = dataItem
		Me.DataGroup = DataGroup
	End Sub
End Class
