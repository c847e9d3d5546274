''' <summary>
''' A worksheet exposing its used range and a row-changed event with its notifier.
''' </summary>
<CLSCompliant(True)> _
Public Interface IWorksheet


Property UsedRange() As Tables.RangeItem

Event RowChanged(ByVal sender As Object, ByVal e As RowChangedEventArgs)
Sub NotifyRowChanged(ByVal sender As Object, ByVal e As RowChangedEventArgs)

End Interface
