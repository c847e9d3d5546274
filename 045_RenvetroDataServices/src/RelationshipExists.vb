' Answers, as a read-only boolean fact, whether a relationship node with this fact's ID exists for
' the current document type. The type comes from the DocumentType item in the PlanSettings group
' and selects which relationship group is searched; the setter always throws.
Imports Renvetro.Fact

Public Class RelationshipExists
    Implements ISimpleFact

    Public ContentModel As ContentModel
    Private _id As String

    Public Property ID() As String Implements Renvetro.Fact.ISimpleFact.ID
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property Value() As Object Implements Renvetro.Fact.ISimpleFact.Value
        Get
            'check the documentType, 
            Dim dt As String
            Dim input As ISettingItemCollection = Me.ContentModel.Data.SettingGroups.Item("PlanSettings")
            dt = CStr(CType(input.Item("DocumentType"), NameValueItem).Value)
            Dim rel As RelationNode = Me.ContentModel.Data.RelationshipGroups.Item(dt).SelectSingleNode(_id)
            Return rel IsNot Nothing

        End Get
        Set(ByVal value As Object)
            Throw New System.ApplicationException("Read only property")
        End Set
    End Property
End Class
