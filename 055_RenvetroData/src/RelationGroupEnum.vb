''' <summary>
''' GroupID is the key used to look a group up in RelationGroupCollection. UNIONALL is a
''' DataGroupEnum, not a RelationGroupEnum.
''' </summary>
Public Class RelationGroupEnum
    'These RelationGroupEnum values are the values used to uniquely Identify the Relationgroup that
    'you want to retrieve, update, delete or add information to.
    '1. GroupID value, which is the name you have given the Relationgroup
    '2. BaseName value, which corresponds to the name of the base collection you wanted to 
    '    associate these Items to

    Public Shared UNIONALL As DataGroupEnum = New DataGroupEnum("unionAll")

    Private _groupID As String
    Private _baseName As String

    Public Sub New(ByVal groupID As String, ByVal baseID As String)
        _groupID = groupID
        _baseName = baseID
    End Sub

    Public Property GroupID() As String
        Get
            Dim result As String = _groupID
            Return result
        End Get
        Set(ByVal Value As String)
            _groupID = Value
        End Set
    End Property

    Public Property Basename() As String
        Get
            Dim result As String = _baseName
            Return result
        End Get
        Set(ByVal Value As String)
            _baseName = Value
        End Set
    End Property
End Class
