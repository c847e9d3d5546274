' Specializes the XML data item collection for RuleItem and exposes it as an IRuleCollection. Each
' interface member forwards to the matching base member, so events, dirty tracking and data-group
' stamping stay the same.
Imports Renvetro.Expert
Public Class RuleItemCollectionXML
	Inherits DataItemCollectionXML(Of RuleItem)
	Implements Renvetro.Expert.IRuleCollection


	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal ID As String, ByVal baseName As String, ByVal xmlGroupElement As System.Xml.XmlElement)
		MyBase.New(ID, baseName, xmlGroupElement)
	End Sub
#Region " IRuleCollection Members "

	Private Function IRuleCollection_Contains(ByVal key As String) As Boolean Implements Renvetro.Expert.IRuleCollection.Contains
		Return MyBase.Contains(key)
	End Function

	Private Property IRuleCollection_ID() As String Implements Renvetro.Expert.IRuleCollection.ID
		Get
			Return MyBase.ID
		End Get
		Set(ByVal Value As String)
			MyBase.ID = Value
		End Set
	End Property

	Private Property IRuleCollection_Item(ByVal index As Integer) As Renvetro.Expert.IRule Implements Renvetro.Expert.IRuleCollection.Item
		Get
			' The base getter returns IDataItem, which is converted to IRule on return.
			Return MyBase.Item(index)
		End Get
		Set(ByVal Value As Renvetro.Expert.IRule)
			' The base index setter always throws NotSupportedException, so rules cannot be
			' replaced by index.
			MyBase.Item(index) = Value
		End Set
	End Property

	Private Property IRuleCollection_Item(ByVal key As String) As Renvetro.Expert.IRule Implements Renvetro.Expert.IRuleCollection.Item
		Get
			Return MyBase.Item(key)
		End Get
		Set(ByVal Value As Renvetro.Expert.IRule)
			MyBase.Item(key) = Value
		End Set
	End Property

#End Region

End Class
