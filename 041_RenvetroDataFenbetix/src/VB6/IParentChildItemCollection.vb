' Declares a collection contract for ParentChildItem objects, indexable by key or position, with
' saving, removal and serialization to a string or stream.
Imports System.IO

Namespace VB6

    Public Interface IParentChildItemCollection
        Inherits ICollection

        Property ID As String
        Property GroupName As String
        Property BaseName As String

        Default Overloads Property Item(ByVal key As String) As ParentChildItem
        Default Overloads Property Item(ByVal index As Integer) As ParentChildItem
        ''' <summary>
        ''' The item is passed ByRef, so an implementation may replace the caller's reference.
        ''' </summary>
        Overloads Sub Save(ByRef item As ParentChildItem)
        Overloads Function Remove(ByVal key As String) As Boolean
        Overloads Function Serialize() As String
        Overloads Sub Serialize(ByRef stream As Stream)

    End Interface

End Namespace
