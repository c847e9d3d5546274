Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml
Imports System.ComponentModel
Imports Renvetro.Views.AlternateViews


Namespace Definitions

    ''' <summary>
    ''' an instance is in package for the active end user.  Also the defaults for a  design user.
    ''' Defaults are stored in special table defaults workbook.
    ''' </summary>
    <CLSCompliant(True), XmlRoot("TableDefinitions")> _
Public Class TableDefinitions
    Inherits KeyedCollection(Of String, TableDefinition)
    Implements IAlternateViewCollection
    Implements IDisposable


    ''' <summary>
    ''' Definitions are keyed by ID. Adding a second definition with an existing ID throws
    ''' ArgumentException, which is why Merge checks Contains first.
    ''' </summary>
    Protected Overloads Overrides Function GetKeyForItem(ByVal item As TableDefinition) As String
        Return item.ID
    End Function

    ''' <summary>
    ''' An out-of-range index returns Nothing instead of throwing.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal index As Integer) As TableDefinition
        Get
            Try
                ' The try catch is here cause there are no limits.
                Return MyBase.Item(index)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
    ''' <summary>
    ''' An unknown key returns Nothing. A Nothing key also returns Nothing, because the exception
    ''' from Contains is caught.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal key As String) As TableDefinition
        Get
            Try
                ' The try catch is here cause there are no limits.
                If Contains(key) Then
                    Return MyBase.Item(key)
                End If

                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    Public Overridable Sub Serialize(ByRef stream As Stream)
        Dim serializer As New XmlSerializer(Me.GetType)

        ' Mapping the empty prefix to the empty namespace is what drops the xsi and xsd
        ' declarations from the root element.
        Dim ns As New XmlSerializerNamespaces()
        ' To prevent name spaces from getting writen into the XML output
        ns.Add("", "")


        serializer.Serialize(stream, Me, ns)
    End Sub

    Public Overridable Function Serialize() As String
        ' 1024 is only the initial capacity; the stream grows as needed.
        Dim stream As Stream = New MemoryStream(1024)
        Me.Serialize(stream)

        stream.Flush()
        stream.Position = 0

        ' Read the version code and the remainder.
        Dim reader As New StreamReader(stream)
        ' The first line is the XML declaration. It is dropped when anything follows, so the
        ' result starts at the root element; it is kept only when it is the whole output.
        Dim xml As String = reader.ReadLine
        Dim rest As String = reader.ReadToEnd

        If Not xml.StartsWith("<?xml version=") Then
            Return xml & rest
        Else
            If rest.Length = 0 Then
                'if we do not strip out, next read will cause crash becuase there'nothing
                Return xml
            Else
                Return rest
            End If
        End If

    End Function
    ''' <summary>
    ''' Deserializes into a new instance, then copies each non-Nothing public field and writable,
    ''' non-indexed property onto this instance. Nothing values leave the current values in place.
    ''' The read definitions are then added, each replacing one with the same ID.
    ''' </summary>
    Public Overridable Sub Deserialize(ByVal stream As Stream)
        Dim me_data As Object

        Dim serializer As New XmlSerializer(Me.GetType)
        Dim t As Type = Me.GetType
        me_data = serializer.Deserialize(stream)


        Dim fld As Reflection.FieldInfo
        Dim data As Object
        For Each fld In t.GetFields
            data = fld.GetValue(me_data)
            If Not data Is Nothing Then
                fld.SetValue(Me, data)
            End If
        Next

        Dim prop As Reflection.PropertyInfo
        For Each prop In t.GetProperties
            If Not prop.CanRead OrElse Not prop.CanWrite OrElse prop.GetIndexParameters.Length > 0 Then Continue For
            data = prop.GetValue(me_data, Nothing)
            If Not data Is Nothing Then
                prop.SetValue(Me, data, Nothing)
            End If
        Next

        For Each td As TableDefinition In CType(me_data, TableDefinitions)
            If Me.Contains(td.ID) Then
                Me.Remove(td.ID)
            End If
            Me.Add(td)
        Next
    End Sub

    Public Sub Deserialize(ByVal serializedData As String)
        ' The length is a capacity hint only; the stream expands to fit the encoded bytes.
        Dim stream As Stream = New MemoryStream(serializedData.Length)
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        ' Flush before rewinding, or the serializer would read an empty or partial stream.
        writer.Flush()
        writer.BaseStream.Position = 0

        ' Read the version code and the remainder.
        Deserialize(writer.BaseStream)
        ' Closing the writer also closes the underlying memory stream.
        writer.Close()
    End Sub
    Public Sub Deserialize(ByVal xmlElement As XmlElement)
        ' Goes through the element's OuterXml string, so the element itself becomes the root.
        Deserialize(xmlElement.OuterXml)
    End Sub


#Region "IAlternateViewCollection Members"
    Private Property _alernateViewGroupID() As String Implements IAlternateViewCollection.AlernateViewGroupID

    Private Property _Item(ByVal index As Integer) As IAlternateView Implements IAlternateViewCollection.Item
        Get
            Return MyBase.Item(index)
        End Get
        Set(ByVal value As IAlternateView)

        End Set
    End Property
    Private Property _Item(ByVal key As String) As IAlternateView Implements IAlternateViewCollection.Item
        Get
            Return MyBase.Item(key)
        End Get
        Set(ByVal value As IAlternateView)

        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns the first ClassicTableDefinition whose DataRanges lists the ID, compared
    ''' case-insensitively. Other definition types are skipped, and Nothing is returned when there
    ''' is no match.
    ''' </summary>
    Public Function GetTableDefinition(ByVal rangeItemID As String) As TableDefinition
        Dim key As String
        Dim listTableDefinition As ClassicTableDefinition
        For Each tableDefinition As TableDefinition In Me
            If TypeOf tableDefinition Is ClassicTableDefinition Then
                listTableDefinition = CType(tableDefinition, ClassicTableDefinition)
                If listTableDefinition.DataRanges Is Nothing Then Continue For
                For Each key In listTableDefinition.DataRanges
                    If String.Compare(key, rangeItemID, True) = 0 Then
                        Return tableDefinition
                    End If
                Next
            End If
        Next

        Return Nothing

    End Function
    ''' <summary>
    ''' Adds only IDs not already present, so existing definitions win. An exception is swallowed,
    ''' and definitions added before it stay in the collection.
    ''' </summary>
    Public Sub Merge(ByVal additionalTableDefs As TableDefinitions)
        Try
            If Not additionalTableDefs Is Nothing Then
                For Each td As TableDefinition In additionalTableDefs
                    If Not Me.Contains(td.ID) Then
                        ' The same instance now sits in both collections, so disposing either
                        ' collection disposes it.
                        Me.Add(td)
                    End If
                Next
            End If

        Catch

        End Try
    End Sub

#Region "IDisposable Members"
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)


        ' Every definition is disposed on the first call only; later calls do nothing.
        If Not Me.disposedValue Then
            For Each tableDefinition As TableDefinition In Me
                tableDefinition.Dispose()
            Next

        End If
        Me.disposedValue = True

    End Sub
    Dim disposedValue As Boolean = False 'To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
End Namespace
