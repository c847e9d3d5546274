' Contract for a document that can be started new, opened, saved to a file or a stream, and
' closed. It exposes a content model, data item info, a dirty flag and outline node collections
' keyed by string. Besides the plain start and open, it declares soft variants with matching
' finish methods; FinishSoftOpen takes the filename and a list of delayed instructions. Events
' report opening, closing, progress and outline changes, and ask for a seed document.
Imports pd = Renvetro.Data
Imports System.IO


Public Interface IDocument
	Event AfterOpen(ByVal sender As Object, ByVal e As System.EventArgs)
	Event OnClose(ByVal sender As Object, ByVal e As System.EventArgs)
	Event GetSeedDocument(ByVal Sender As Object, ByVal SeedDocument As SeedDocumentEventArgs)
	Event UpdateProgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)

	Sub StartNew(ByVal Filename As String)
	Sub SoftStartNew(ByVal Filename As String)
	Sub FinishSoftStartNew()
	Sub Open(ByVal Filename As String, Optional ByVal FullHydration As Boolean = True)
	''' <summary>
	''' Unlike Open, whose FullHydration defaults to True, SoftOpen defaults it to False when the
	''' argument is omitted.
	''' </summary>
	Sub SoftOpen(ByVal Filename As String, Optional ByVal FullHydration As Boolean = False)
	Sub FinishSoftOpen(Filename As String, Instructions As List(Of IDelayedInstruction))
	Sub Close()
	Sub Save(ByVal Filename As String)
	Sub Save(ByVal Stream As Stream)
	Property ContentModel As Data.ContentModel
	Property OutlineId As String
	ReadOnly Property CurrentOutline As pd.IOutlineNodeCollection
	Property DataItemInfo As DataItemInfo
	ReadOnly Property OutlineNodesCollections As Dictionary(Of String, pd.IOutlineNodeCollection)
	Sub ResetOutlineNodes()
	Property IsDirty As Boolean
	Event CurrentOutlineChanged(ByVal sender As Object, ByVal e As System.EventArgs)
End Interface
