' Holds a serializable list of document tags and finds tags by name, ignoring case and surrounding
' whitespace.
Imports System.Collections.Generic

Imports Renvetro.TSD.Entity.DocTagEntity

Namespace Collection


    <Serializable()> _
    Public Class DocTagCollection
        Inherits List(Of DocTag)


        Public Function FindByTagName(ByVal tagName As String) As DocTagCollection

            Dim tags As New DocTagCollection

            For Each t As Renvetro.TSD.Entity.DocTagEntity.DocTag In Me

                ' Both sides are trimmed and lower-cased, so " Div " matches "div", and matches
                ' keep their list order.
                If t.Name.Trim.ToLower = tagName.Trim.ToLower Then
                    tags.Add(t)
                End If

            Next

            Return tags

        End Function

    End Class

End Namespace
