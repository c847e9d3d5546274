' A singleton tag in the style group, marked as a top-level group; like the other group tags, it
' returns Nothing from Accept.
Namespace Entity.DocTagEntity
    <Serializable()> _
    Public Class ClassTag
        Inherits DocTag

     

        Public Sub New()
            Me.SingletonTag = True
            Me._IsTopLevelGroup = True
        End Sub

        Public Overrides ReadOnly Property TagGroupType() As DocTagGroupType
            Get
                ' This is the same Style group that StyleAttributeLevelFlagTag reports.
                Return DocTagGroupType.Style
            End Get
        End Property

        'Group tags have no visit of their own
        Public Overrides Function Accept(ByVal visitor As Interfaces.IDocTagVisitor) As Object
            Return Nothing
        End Function

    End Class
End Namespace
