' A singleton tag that reports the End_Tag group and returns Nothing from Accept; unlike ClassTag
' and StyleAttributeLevelFlagTag, it is not flagged as a top-level group.
Namespace Entity.DocTagEntity
    <Serializable()> _
    Public Class END_TAG
        Inherits DocTag


        Public Sub New()
            MyBase.New()
            Me.SingletonTag = True
        End Sub

        Public Overrides ReadOnly Property TagGroupType() As Renvetro.TSD.Entity.DocTagEntity.DocTagGroupType
            Get
                Return DocTagGroupType.End_Tag
            End Get
        End Property

        'Group tags have no visit of their own
        Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
            Return Nothing
        End Function

    End Class
End Namespace
