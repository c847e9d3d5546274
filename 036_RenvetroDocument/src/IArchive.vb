''' <summary>
''' Contract for keeping documents under string keys, fetching them back and listing those keys.
''' </summary>
Public Interface IArchive
	Function ArchiveExists(ByVal Key As String) As Boolean
	Function GetArchive(ByVal Key As String) As IDocument
	Sub Archive(ByVal Key As String)
	Function GetArchiveKeys() As List(Of String)
End Interface
