' Base for XML-persisted data items whose saving, removal, caching and refresh subscription are
' carried out by whoever handles the UpdateDataItem event. Each of those calls builds an
' UpdateDataItemEventArgs with an action and raises the event, and Remove reads back the handler's
' Result. State moves as XmlSerializer text: BeginEdit snapshots the Serialize output and
' CancelEdit restores it through Deserialize. NotifyFactChanged and Clone copy another instance's
' state by the same round trip. Deserialize copies values from a freshly deserialized object onto
' the existing instance, so its identity and event subscribers are kept. The _editing flag ties
' BeginEdit, CancelEdit, EndEdit and the Save methods together.
Imports Renvetro.Expert
Imports Renvetro.Fact
Imports System.IO
Imports System.Xml.Serialization

<CLSCompliant(True)> _
Public MustInherit Class DataItem
    Implements IDataItem
    Implements System.IComparable
    Implements IDisposable
    Implements IEditableFact
    Implements IInvocationID

    Public Event UpdateDataItem As IDataItem.UpdateDataItemHandler Implements IDataItem.UpdateDataItem

    Private Event OnRefresh As Fact.OnRefreshHandler Implements Fact.IFact.OnRefresh
    Public Event AfterRefresh(ByVal sender As Object) Implements Fact.IFact.AfterRefresh
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub
    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    Private _id As String

    Private _dataGroup As DataGroupEnum
    ''' <summary>
    ''' Snapshot of the Serialize output taken by BeginEdit; CancelEdit reads it and both CancelEdit
    ''' and EndEdit clear it.
    ''' </summary>
    Private _originalData As String
    ''' <summary>
    ''' True from BeginEdit until the edit ends; while it is set, further BeginEdit calls do
    ''' nothing, so the first snapshot is kept.
    ''' </summary>
    Private _editing As Boolean
    ''' <summary>
    ''' Set while a refresh from another item is running, so a second notification reaching this
    ''' instance during that refresh returns at once.
    ''' </summary>
    Private _inNotifyFactChanged As Boolean

    ''' <summary>
    ''' Backing store reached only through the private IInvocationID.FactIDs implementation.
    ''' </summary>
    Private _qualifierIDs As Dictionary(Of String, ParseLongID)

    ''' <summary>
    ''' esegue la deserializzazione dallo stream fornito
    ''' </summary>
    Public Overridable Sub Deserialize(ByVal stream As System.IO.Stream) Implements IDataItem.Deserialize
        ' XmlSerializer builds a separate instance of the runtime type. Its public fields and
        ' writable properties are then copied onto Me, so this object, its subscribers and its
        ' edit state stay in place.
        Dim serializer As New System.Xml.Serialization.XmlSerializer(Me.GetType)
        Dim itemType As Type
        itemType = Me.GetType

        Dim o As Object = serializer.Deserialize(stream)
        Dim q As System.Reflection.FieldInfo
        Dim v As Object
        For Each q In itemType.GetFields
            v = q.GetValue(o)
            ' Only non-Nothing values are copied, so a reference member that is Nothing in the XML
            ' keeps its current value here; CancelEdit clears such members afterwards through
            ' RestoreNothingMembers. Value-type members are never Nothing once boxed, so they are
            ' always overwritten.
            If Not (v Is Nothing) Then
                q.SetValue(Me, v)
            End If
        Next
        Dim p As System.Reflection.PropertyInfo
        For Each p In itemType.GetProperties
            If p.CanWrite Then
                v = p.GetValue(o, Nothing)
                If Not (v Is Nothing) Then
                    p.SetValue(me, v, Nothing)
                End If
            End If
        Next
        return

    End Sub

    ''' <summary>
    ''' esegue la deserializzazione a partire dal testo serializzato
    ''' </summary>
    Public Sub Deserialize(ByVal serializedData As String) Implements IDataItem.Deserialize
        ' The length is only an initial capacity. The StreamWriter encodes the text as UTF-8, and
        ' the stream must be rewound before reading or the serializer would start at its end.
        Dim stream As New System.IO.MemoryStream(serializedData.Length)
        Dim writer As New StreamWriter(stream)
        writer.Write(serializedData)
        writer.Flush()
        stream.Position = 0
        Deserialize(stream)
        ' Closing the writer also closes the MemoryStream, so this is done only after
        ' deserialization has finished.
        writer.Close()
    End Sub

    Public Sub Deserialize(ByVal xmlElement As System.Xml.XmlElement) Implements IDataItem.Deserialize
        ' Only the element's outer XML text is passed on, so the element's own tag must match the
        ' root element the serializer expects for this type.
        Deserialize(xmlElement.OuterXml)
    End Sub

    Public Overridable Sub Serialize(ByRef stream As System.IO.Stream) Implements IDataItem.Serialize
        Dim formatter As New System.Xml.Serialization.XmlSerializer(Me.GetType)
        Dim ns As New XmlSerializerNamespaces
        ' Mapping the empty prefix to the empty namespace stops XmlSerializer from adding its
        ' default xsi and xsd namespace declarations to the root element.
        ns.Add("", "")
        formatter.Serialize(stream, Me, ns)
    End Sub

    ''' <summary>
    ''' restituisce il messaggio xml in formato stringa
    ''' </summary>
    Public Overridable Function Serialize() As String Implements IDataItem.Serialize
        Dim firstLine As String
        Dim returnValue As String
        Dim stream As System.IO.Stream
        stream = New System.IO.MemoryStream(1024)
        Serialize(stream)
        stream.Flush()
        ' Rewinds so the reader sees the whole document from the start.
        stream.Position = 0
        Dim reader As New StreamReader(stream)
        firstLine = reader.ReadLine
        returnValue = reader.ReadToEnd
        ' An XML declaration line is dropped when more text follows: a declaration line followed
        ' by <Item ID="a" /> returns just the second part. A declaration that is the only line is
        ' returned as is. ReadLine strips the line break, so in the other branch the first two
        ' lines are joined without one.
        If firstLine.StartsWith("<?xml version=") Then
            If returnValue.Length = 0 Then
                returnValue = firstLine
            End If
        Else
            returnValue = firstLine & returnValue
        End If
        Return returnValue
    End Function

#Region " IDataItem Members "
    ''' <summary>
    ''' Written as the ID attribute. NotifyFactChanged also matches items by this value.
    ''' </summary>
    <XmlAttribute("ID")> Public Overridable Property [ID]() As String Implements IDataItem.ID, IInvocationID.ID
        Get
            Return _id
        End Get
        Set(ByVal Value As String)
            _id = value
        End Set
    End Property
    <XmlIgnore()> Public ReadOnly Property LongID() As String Implements IDataItem.LongID
        Get
            ' With a data group set, the group's ID becomes a prefix: group ID "Plans" and ID "42"
            ' give "Plans/42". Otherwise the plain ID is returned.
            If Not _dataGroup Is Nothing Then
                Return String.Concat(Me.DataGroup.ID, "/", ID)
            End If
            Return ID
        End Get
    End Property

#End Region
    Public Sub New()
        MyBase.New()

    End Sub


#Region " IComparable.CompareTo "
    ''' <param name="obj">The object to compare this instance with. </param>
    ''' <returns>A 32-bit signed integer that indicates the relative order of the objects being compared. 
    ''' The return value has these meanings: 
    '''  Value 
    '''  Meaning 
    '''  Less than zero This instance is less than obj. 
    '''  Zero This instance is equal to obj. 
    '''  Greater than zero This instance is greater than obj.</returns>
    Public Overridable Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
        ' Nothing sorts before any item. Items compare by ToString without regard to case, so
        ' "abc" and "ABC" give zero. An argument that is not a DataItem makes CType throw
        ' InvalidCastException.
        If obj Is Nothing Then
            Return 1
        End If
        Dim otherItem As DataItem
        otherItem = CType(obj, DataItem)
        Return System.String.Compare(ToString, otherItem.ToString, True)
    End Function
#End Region

#Region " IVariableFact.Value "
    ''' <summary>
    ''' Exposes the item itself as its fact value, and the setter ignores whatever is assigned.
    ''' XmlIgnore keeps this self-reference out of the XML.
    ''' </summary>
    <XmlIgnore()> _
    Public Overridable Property Value() As Object Implements Fact.IVariableFact.Value
        Get
            Return Me
        End Get
        Set(ByVal Value As Object)
            ' does nothing
        End Set
    End Property

    ''' <summary>
    ''' Raises UpdateDataItem with Me as sender, whatever sender is passed; handlers can write
    ''' results back into e.
    ''' </summary>
    Public Sub OnUpdateDataItem(ByVal sender As Object, ByRef e As UpdateDataItemEventArgs)
        RaiseEvent UpdateDataItem(Me, e)
    End Sub
#End Region
    ''' <summary>
    ''' Takes the snapshot only on the first call of an edit, then announces BeginEdit to
    ''' UpdateDataItem handlers.
    ''' </summary>
    Public Sub BeginEdit() Implements IEditableFact.BeginEdit
        If Not _editing Then
            _editing = True
            _originalData = Serialize()
            Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.BeginEdit)
            OnUpdateDataItem(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing outside an edit. After restoring, the snapshot is discarded and CancelEdit is
    ''' announced.
    ''' </summary>
    Public Overridable Sub CancelEdit() Implements IEditableFact.CancelEdit
        If _editing Then
            ' This rolls back through Deserialize; members that were Nothing in the snapshot are
            ' then set back to Nothing.
            Deserialize(_originalData)
            RestoreNothingMembers(_originalData)
            _editing = False
            _originalData = Nothing
            Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.CancelEdit)
            OnUpdateDataItem(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Deserializes the snapshot into a scratch object and sets to Nothing each public field and
    ''' simple read/write property that is Nothing there. This completes the rollback that
    ''' Deserialize leaves partial.
    ''' </summary>
    Private Sub RestoreNothingMembers(ByVal serializedData As String)
        Dim serializer As New XmlSerializer(Me.GetType)
        Dim o As Object
        Using reader As New StringReader(serializedData)
            o = serializer.Deserialize(reader)
        End Using
        For Each q As System.Reflection.FieldInfo In Me.GetType.GetFields
            ' Constants cannot be assigned. XmlIgnore members never reach the XML, so they would
            ' read as Nothing in the scratch object and would otherwise be cleared even though the
            ' snapshot holds nothing about them.
            If Not q.IsLiteral AndAlso Not q.IsDefined(GetType(XmlIgnoreAttribute), True) AndAlso q.GetValue(o) Is Nothing Then
                q.SetValue(Me, Nothing)
            End If
        Next
        For Each p As System.Reflection.PropertyInfo In Me.GetType.GetProperties
            ' Indexed properties are skipped because GetValue with no index arguments cannot read
            ' them.
            If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters.Length = 0 AndAlso Not p.IsDefined(GetType(XmlIgnoreAttribute), True) Then
                If p.GetValue(o, Nothing) Is Nothing Then
                    p.SetValue(Me, Nothing, Nothing)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The edit state is cleared before Save, so Save finds _editing already False. Outside an
    ''' edit, nothing is saved.
    ''' </summary>
    Public Sub EndEdit() Implements IEditableFact.EndEdit
        If _editing Then
            _editing = False
            _originalData = Nothing
            Save()
        End If
    End Sub

    ''' <summary>
    ''' The return value is whatever the UpdateDataItem handlers set on the event arguments.
    ''' </summary>
    Public Overridable Function Remove() As Boolean Implements IEditableFact.Remove
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.Remove)
        OnUpdateDataItem(Me, e)
        Return e.Result
    End Function

    ''' <summary>
    ''' Save this instance
    ''' </summary>
    Public Overridable Sub Save() Implements IEditableFact.Save
        ' The actual persistence is done by the UpdateDataItem handlers; afterwards the edit flag
        ' is cleared, leaving any snapshot unused.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.Save)
        OnUpdateDataItem(Me, e)
        If _editing Then
            _editing = False
        End If
    End Sub
    Public Sub SaveOptimized()
        ' Behaves like Save but passes the SaveOptimized action to handlers.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.SaveOptimized)
        OnUpdateDataItem(Me, e)
        If _editing Then
            _editing = False
        End If
    End Sub
    Public Overridable Sub SaveIfPresent() Implements IDataItem.SaveIfPresent
        ' Behaves like Save but passes the SaveIfPresent action to handlers.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.SaveIfPresent)
        OnUpdateDataItem(Me, e)
        If _editing Then
            _editing = False
        End If
    End Sub

    ''' <summary>
    ''' Aggiorna l'informazione in base a quella del documento passato
    ''' </summary>
    ''' <param name="sender">The object that send the event</param>
    ''' <param name="e">The argumets fo the event</param>
    Public Overridable Sub NotifyFactChanged(ByVal sender As Object, ByVal e As Fact.FactChangedEventArgs) Implements Fact.IFact.NotifyFactChanged
        ' Reacts only when a different instance with the same ID changed. The flag blocks re-entry
        ' on this instance while its refresh runs.
        Try
            If _inNotifyFactChanged Then
                Exit Sub
            End If
            If e.Item.ID = ID Then
                If Not Me Is e.Item Then
                    _inNotifyFactChanged = True
                    ' OnRefresh handlers can veto the refresh by setting Cancel. Otherwise the
                    ' other item's state is copied over through a Serialize/Deserialize round trip
                    ' and AfterRefresh is raised.
                    Dim cancelEventArgs As New Fact.FactRefreshCancelEventArgs(e.Item)
                    RaiseEvent OnRefresh(Me, cancelEventArgs)
                    If Not cancelEventArgs.Cancel Then
                        ' CType requires e.Item to implement IDataItem. Because Deserialize copies
                        ' only non-Nothing members, members that are Nothing in the other item
                        ' keep their values here.
                        Deserialize(CType(e.Item, IDataItem).Serialize)
                        RaiseEvent AfterRefresh(Me)
                    End If
                    _inNotifyFactChanged = False
                End If
            End If
        Catch
            _inNotifyFactChanged = False
        End Try
    End Sub

    ''' <summary>
    ''' Si iscrive alla variazione del documento originale
    ''' </summary>
    Public Sub AddHandlerForRefresh() Implements Fact.IFact.AddHandlerForRefresh
        ' The subscription itself is made by the UpdateDataItem handler that receives this action,
        ' not here.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.AddHandlerNotifyFactChanged)
        OnUpdateDataItem(Me, e)
    End Sub

    Public Sub RemoveHandlerForRefresh() Implements Fact.IFact.RemoveHandlerForRefresh
        ' Counterpart of AddHandlerForRefresh; Dispose also calls it.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.RemoveHandlerNotifyFactChanged)
        OnUpdateDataItem(Me, e)
    End Sub

    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first disposal with disposing True asks for the refresh subscription to be
        ' removed, and any error from the handlers is ignored.
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    RemoveHandlerForRefresh()
                Catch
                End Try

            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Private Property IInvocationID_FactIDs() As System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID) Implements Renvetro.Fact.IInvocationID.FactIDs
        Get
            Return _qualifierIDs
        End Get
        Set(ByVal value As System.Collections.Generic.Dictionary(Of String, Renvetro.Fact.ParseLongID))
            _qualifierIDs = value
        End Set
    End Property

    Public Property DataGroup() As Renvetro.Data.DataGroupEnum Implements IDataItem.DataGroup
        Get
            Return _dataGroup
        End Get
        Set(ByVal value As Renvetro.Data.DataGroupEnum)
            _dataGroup = value
        End Set
    End Property

    Public Sub Accept(ByVal visitor As IVisitor) Implements Renvetro.Data.IDataItem.Accept
        visitor.Visit(Me)
    End Sub

    Public Function GetUpdateDataItemInvocationList() As [Delegate]()
        Dim invocationList As [Delegate]()
        Try
            ' UpdateDataItemEvent is the delegate VB keeps behind the UpdateDataItem event. With
            ' no subscribers it is Nothing, the call throws, and the method returns Nothing.
            invocationList = UpdateDataItemEvent.GetInvocationList
        Catch
        End Try
        Return invocationList
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim item As DataItem
        ' Builds a new instance of the runtime type through its parameterless constructor and
        ' copies state by XML round trip; DataGroup is then assigned directly. Event subscribers
        ' are not carried over.
        item = Activator.CreateInstance(Me.GetType)
        item.Deserialize(Me.Serialize)
        item.DataGroup = Me.DataGroup
        Return item
    End Function

    Public Sub AddToCache()
        ' The handlers that receive AddToCache or RemoveFromCache do the actual cache work.
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.AddToCache)
        OnUpdateDataItem(Me, e)
    End Sub

    Public Sub RemoveFromCache()
        Dim e As New UpdateDataItemEventArgs(Me, UpdateDataItemAction.RemoveFromCache)
        OnUpdateDataItem(Me, e)
    End Sub
End Class
