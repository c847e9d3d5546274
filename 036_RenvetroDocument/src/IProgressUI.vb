''' <summary>
''' Contract for a progress display with setup, start, stop, description text and a running flag.
''' </summary>
Public Interface IProgressUI

	Sub Init()

	Sub Go()

	Sub [Stop]()

	Property Description As String

	ReadOnly Property InProgress As Boolean
End Interface
