' Holds a serializable list of document states and filters it by exact runtime type, returning the
' matches in a new collection.
Imports System.Collections.Generic

Imports Renvetro.TSD.Interfaces

Namespace Collection


    <Serializable()> _
    Public Class DocStateCollection
        Inherits List(Of IDocState)

        Public Function FindByState(ByVal type As System.Type) As DocStateCollection

            Dim tags As New DocStateCollection

            For Each t As Renvetro.TSD.Interfaces.IDocState In Me

                ' The test is exact type identity, so instances of subclasses of the requested
                ' type are not matched.
                If t.GetType() Is type Then
                    tags.Add(t)
                End If

            Next

            Return tags

        End Function

    End Class

End Namespace
