' Specializes the XML data item collection for TriggerItem and exposes it as an
' ITriggerCollection, forwarding the basic members to the base class. It also looks up triggers by
' fact ID, and optionally by fact group, by running XPath queries directly against the stored XML
' group element.
Imports Renvetro.Expert
Imports System.Xml

Public Class TriggerItemCollectionXML
	Inherits Renvetro.Data.DataItemCollectionXML(Of TriggerItem)
	Implements ITriggerCollection


	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal ID As String, ByVal baseName As String, ByVal xmlGroupElement As System.Xml.XmlElement)
		MyBase.New(ID, baseName, xmlGroupElement)
	End Sub

#Region " ITriggerCollection Members "

	Private Function ITriggerCollection_Contains(ByVal key As String) As Boolean Implements Renvetro.Expert.ITriggerCollection.Contains
		Return MyBase.Contains(key)
	End Function

	Private Property ITriggerCollection_ID() As String Implements Renvetro.Expert.ITriggerCollection.ID
		Get
			Return MyBase.ID
		End Get
		Set(ByVal Value As String)
			MyBase.ID = Value
		End Set
	End Property

	Private Property ITriggerCollection_Item(ByVal index As Integer) As Renvetro.Expert.ITrigger Implements Renvetro.Expert.ITriggerCollection.Item
		Get
			Return MyBase.Item(index)
		End Get
		Set(ByVal Value As Renvetro.Expert.ITrigger)
			MyBase.Item(index) = Value
		End Set
	End Property

	Private Property ITriggerCollection_Item(ByVal key As String) As Renvetro.Expert.ITrigger Implements Renvetro.Expert.ITriggerCollection.Item
		Get
			Return MyBase.Item(key)
		End Get
		Set(ByVal Value As Renvetro.Expert.ITrigger)
			MyBase.Item(key) = Value
		End Set
	End Property

	Private ReadOnly Property Item(ByVal factId As String) As Renvetro.Expert.ITrigger() Implements Renvetro.Expert.ITriggerCollection.Items
		Get
			' For factId "F1" the query is ./Trigger[@FactID = "F1"], which matches only direct
			' Trigger children of the group element.
			Return GetItems("./Trigger[@FactID = """ & factId & """]")
		End Get
	End Property

	Private ReadOnly Property Item(ByVal factId As String, ByVal factGroup As String) As Renvetro.Expert.ITrigger() Implements Renvetro.Expert.ITriggerCollection.Items
		Get
			Return GetItems("./Trigger[@FactGroup  = """ & factGroup & """ and @FactID = """ & factId & """]")
		End Get
	End Property

	Private Function GetItems(ByVal xPath As String) As Renvetro.Expert.ITrigger()
		Dim i As Integer = 0


		Dim li As XmlNodeList = _internalCollection.XMLGroupElement.SelectNodes(xPath)
		' With no matches, li.Count - 1 is -1, which gives an empty array rather than Nothing.
		Dim ts(li.Count - 1) As TriggerItem
		Dim t As TriggerItem
		Dim xle As XmlElement
		For Each xle In li
			' Each match becomes a new TriggerItem built from the node's XML, so the returned
			' triggers are separate from the stored items. They also get no data group and no
			' update handler.
			t = New TriggerItem
			' Deserialize is reached through the Renvetro.Expert.Action type.
			DirectCast(t, Renvetro.Expert.Action).Deserialize(xle.OuterXml)
			ts(i) = t
			i += 1
		Next

		Return ts
	End Function

#End Region


End Class
