''' <summary>
''' Splits a long fact ID at its first slash into a group ID and a fact ID, and joins the two back
''' with a slash. For example "a/b/c" gives group "a" and ID "b/c", while "abc" gives a Nothing
''' group and ID "abc".
''' </summary>
<CLSCompliant(True)> _
Public Class ParseLongID
    Private _groupId As String
    Private _id As String

    Public Sub New(ByVal groupId As String, ByVal id As String)
        _groupId = groupId
        _id = id

    End Sub

    Public Sub New(ByVal longID As String)

        ' The count of 2 keeps any later slashes inside the ID part; a Nothing longID throws here.
        Dim items() As String = longID.Split(New Char() {"/"c}, 2)

        Select Case items.Length
            Case 2
                _groupId = items(0)
                _id = items(1)


            Case Else
                _groupId = Nothing
                _id = items(0)

        End Select

    End Sub

    Public Property GroupID() As String
        Get
            Return _groupId
        End Get
        Set(ByVal value As String)
            _groupId = value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property


    Public Function GetLongID() As String
        Return ParseLongID.GetLongID(Me.GroupID, Me.ID)
    End Function

    Public Shared Function GetLongID(ByVal GroupId As String, ByVal Id As String) As String
        Return GroupId & "/" & Id
    End Function
End Class
