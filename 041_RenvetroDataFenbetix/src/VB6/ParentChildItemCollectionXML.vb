' Holds the ParentChild items of one Relationships element and writes them back as XML. The
' constructor takes an XMLDuplicateKeyedCollection, which the factory's GetRelationships builds
' over the element because IDs there may repeat. The shadowed properties and the Item, Remove and
' Save members pass straight to the base collection, so this class can also satisfy
' IParentChildItemCollection. Serialize wraps each item's own output in an element named by
' GroupName that carries the ID attribute.
Imports System.IO
Imports Renvetro.Data.Fenbetix.VB6

Namespace VB6
Public Class ParentChildItemCollectionXML
    Inherits DataItemCollectionXML(Of ParentChildItem)
    Implements IParentChildItemCollection

    Public Sub New(ByVal ID As String, ByVal groupName As String, ByVal baseName As String, ByVal internalCollection As XMLDuplicateKeyedCollection(Of ParentChildItem))
        MyBase.New(ID, groupName, baseName, internalCollection)
    End Sub

    Public Shadows Property BaseName() As String Implements IParentChildItemCollection.BaseName
        Get
            Return MyBase.BaseName
        End Get
        Set(ByVal value As String)
            MyBase.BaseName = value
        End Set
    End Property

    Public Shadows Property GroupName() As String Implements IParentChildItemCollection.GroupName
        Get
            Return MyBase.GroupName
        End Get
        Set(ByVal value As String)
            MyBase.GroupName = value
        End Set
    End Property

    ''' <summary>
    ''' Both Item overloads cast the base result to ParentChildItem, and setters store the value
    ''' through the base collection unchanged.
    ''' </summary>
    Default Public Overloads Property Item(ByVal index As Integer) As ParentChildItem Implements IParentChildItemCollection.Item
        Get
            Return CType(MyBase.Item(index), ParentChildItem)
        End Get
        Set(ByVal value As ParentChildItem)
            MyBase.Item(index) = value
        End Set
    End Property
    Default Public Overloads Property Item(ByVal key As String) As ParentChildItem Implements IParentChildItemCollection.Item
        Get
            Return CType(MyBase.Item(key), ParentChildItem)
        End Get
        Set(ByVal value As ParentChildItem)
            MyBase.Item(key) = value
        End Set
    End Property

    ''' <summary>
    ''' The result of MyBase.Remove is passed on to the caller.
    ''' </summary>
    Public Overloads Function Remove(ByVal key As String) As Boolean Implements IParentChildItemCollection.Remove
        ' The new VB6 version will take a Core8ID in the form "group.id"
        ' Derived classes of DataItemKeyedCollection should parse this ID
        Return MyBase.Remove(key)
    End Function

    Public Overloads Sub Save(ByRef item As ParentChildItem) Implements IParentChildItemCollection.Save
        MyBase.Save(item)
    End Sub

    ''' <summary>
    ''' Serializes into a memory stream, rewinds it to read the text back, and strips a UTF-8 XML
    ''' declaration if one appears. The 1024 is only a starting capacity, and the memory stream
    ''' grows as needed.
    ''' </summary>
    Public Overloads Function Serialize() As String Implements IParentChildItemCollection.Serialize
        Dim theStream As System.IO.Stream
        theStream = New System.IO.MemoryStream(1024)
        Me.Serialize(theStream)
        theStream.Position = 0
        Dim reader As New StreamReader(theStream)
        Return reader.ReadToEnd.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")
    End Function

    Public Overloads Sub Serialize(ByRef stream As System.IO.Stream) Implements IParentChildItemCollection.Serialize
        Dim writer As System.IO.StreamWriter
        writer = New System.IO.StreamWriter(stream)
        ' The flush pushes the opening tag into the stream before each item writes to that same
        ' stream directly. Without it the tag could land after the items.
        writer.Write("<" & GroupName & " ID=""" & ID & """>")
        writer.Flush()
        Dim childItem As ParentChildItem
        For Each childItem In Me
            childItem.Serialize(stream)
        Next
        ' The writer is flushed rather than closed, because closing it would also close the stream
        ' that the string overload rewinds and reads.
        writer.Write("</" & GroupName & ">")
        writer.Flush()
    End Sub

    Public Shadows Property ID() As String Implements IParentChildItemCollection.ID
        Get
            Return MyBase.ID
        End Get
        Set(ByVal value As String)
            MyBase.ID = value
        End Set
    End Property
End Class
End Namespace
