' Maps a tag name to the DocTag subclass that will represent it, giving list, table and image
' markup typed tag objects and every other name a generic HTMLTag.
Option Explicit On
#Region " Imports "
Imports Renvetro.TSD.Entity.DocTagEntity.ListTagEntity
Imports Renvetro.TSD.Entity.DocTagEntity
#End Region

Public Class DocTagTypeFactory

#Region "Properties "


#End Region
#Region " Fields "

#End Region
#Region " Constructors "

#End Region

#Region " Methods and Functions "
    ''' <summary>
    ''' Names are compared exactly as written, so under the default binary comparison "UL" falls
    ''' through to Case Else and yields an HTMLTag. Row and cell names also produce a TableTag, so
    ''' "table", "tr" and "td" cannot be told apart by the returned type alone.
    ''' </summary>
    Function Execute(ByVal tagName As String) As Entity.DocTagEntity.DocTag
        Select Case tagName
            Case "li"
                Return New ListItemListTag
            Case "ul"
                Return New UnOrderedListTag
            Case "ol"
                Return New OrderedListTag
            Case "table"
                Return New TableTag
            Case "tr"
                Return New TableTag
            Case "td"
                Return New TableTag
            Case "img"
                Return New ImageTag
            Case Else
                Return New HTMLTag
        End Select
    End Function
#End Region

End Class
