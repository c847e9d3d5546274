'- This is a property of the Content Model that represents all the Data associated with a Document
Public Class Data
    ''' <summary>
    ''' The model may be Nothing; Serialize checks for that and then simply omits the Product
    ''' attribute.
    ''' </summary>
    Sub New(ByVal contentModel As ContentModel)
        _contentModel = contentModel
    End Sub

    Private _contentModel As ContentModel
    Public ReadOnly Property ContentModel() As ContentModel
        Get
            Return _contentModel
        End Get
    End Property

    ''' <summary>
    ''' WithEvents lets _dataGroups_BeforeMergeItem relay this collection's BeforeMergeItem;
    ''' assigning a new collection through DataGroups moves that handler to it.
    ''' </summary>
    Private WithEvents _dataGroups As DataGroupCollection(Of IDataItemCollection) = New DataGroupCollection(Of IDataItemCollection)()
    Public Property DataGroups() As DataGroupCollection(Of IDataItemCollection)
        Get
            Return _dataGroups
        End Get
        Set(ByVal value As DataGroupCollection(Of IDataItemCollection))
            _dataGroups = value
        End Set
    End Property

    Private _relationshipGroups As RelationGroupCollection = New RelationGroupCollection()
    Public Property RelationshipGroups() As RelationGroupCollection
        Get
            Return _relationshipGroups
        End Get
        Set(ByVal value As RelationGroupCollection)
            _relationshipGroups = value
        End Set
    End Property

    Private _settingGroups As DataGroupCollection(Of ISettingItemCollection) = New DataGroupCollection(Of ISettingItemCollection)("SettingGroups")
    Public Property SettingGroups() As DataGroupCollection(Of ISettingItemCollection)
        Get
            Return _settingGroups
        End Get
        Set(ByVal value As DataGroupCollection(Of ISettingItemCollection))
            _settingGroups = value
        End Set
    End Property

    ''' <summary>
    ''' Only data groups feed this event; setting groups are not declared WithEvents, so their
    ''' merges are not relayed here.
    ''' </summary>
    Public Event BeforeMergeItem As IDataItemCollection.MergeItemEventHandler

    ''' <summary>
    ''' Serializes to a memory stream, reads it back as text, then strips the two exact XML
    ''' declaration forms, so the returned string starts at the FenbeTix element.
    ''' </summary>
    Public Function Serialize() As String
        Dim s As String
        Dim stream As System.IO.Stream

        stream = New System.IO.MemoryStream(1024)
        Serialize(stream)

        ' Writing leaves the position at the end, so without rewinding, ReadToEnd would return an
        ' empty string.
        stream.Position = 0

        Dim sr As New System.IO.StreamReader(stream)
        s = sr.ReadToEnd()

        s = s.Replace("<?xml version=""1.0"" encoding=""utf-8""?>", "")

        s = s.Replace("<?xml version=""1.0""?>", "")

        Return s
    End Function

    ''' <summary>
    ''' Writes the FenbeTix root by hand, and each group collection writes straight to the same
    ''' stream.
    ''' </summary>
    Public Sub Serialize(ByRef stream As System.IO.Stream)
        ' The writer is flushed but never disposed, because disposing a StreamWriter closes the
        ' underlying stream that the caller still owns.
        Dim sw As New System.IO.StreamWriter(stream)
        Dim prod As String = ""
        sw.WriteLine("<FenbeTix Ver=""10.0.0""")
        ' Only the first document's product is used, and it is escaped for the attribute; for
        ' example, A&B becomes Product="A&amp;B".
        If Not _contentModel Is Nothing AndAlso _contentModel.Documents.Count > 0 Then prod = _contentModel.Documents(0).Product()

        If prod <> "" Then
            sw.Write(" Product=""" & System.Security.SecurityElement.Escape(prod) & """")
        End If
        sw.Write(">")
        ' The flush is needed before the group collections write to the raw stream; otherwise the
        ' buffered opening tag would land after their output.
        sw.Flush()

        ' The output order is fixed as settings, then relationships, then data groups.
        SettingGroups.Serialize(stream)
        RelationshipGroups.Serialize(stream)
        DataGroups.Serialize(stream)

        sw.Write("</FenbeTix>")
        sw.Flush()
    End Sub

    'This function merges an array of DataGroup in to the main DataGroup. The array of DataGroup is generally created during the parsing of one 
    'Deexpert file  
    Public Sub Merge(ByVal dataItems As IDataItemCollection)
        ' Routes by type. An ISettingItemCollection goes only to the setting group with the same
        ' ID, and anything else goes only to the data group with that ID. When no group matches,
        ' nothing is merged and no AfterMerge is raised. The event carries the target group, not
        ' the incoming one.
        Try
            'dataGroups is the main Datagroup object and the array dataGroups() is merged into it
            If dataItems Is Nothing Then
                Return
            ElseIf TypeOf dataItems Is ISettingItemCollection Then
                If SettingGroups.Contains(dataItems.ID) Then
                    SettingGroups(dataItems.ID).Merge(dataItems)
                    RaiseEvent AfterMerge(Me, New AfterMergeEventArgs(SettingGroups(dataItems.ID)))
                End If
            ElseIf DataGroups.Contains(dataItems.ID) Then
                DataGroups(dataItems.ID).Merge(dataItems)
                RaiseEvent AfterMerge(Me, New AfterMergeEventArgs(DataGroups(dataItems.ID)))
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Merges another Data object in three passes. A failure in one group is swallowed by the
    ''' overloads below, so the remaining groups still merge.
    ''' </summary>
    Public Sub Merge(ByVal data As Data)
        Merge(data.DataGroups)
        Merge(data.SettingGroups)
        Merge(data.RelationshipGroups)
    End Sub

    Public Event AfterMerge(ByVal sender As Object, ByVal e As AfterMergeEventArgs)

    ''' <summary>
    ''' Each incoming relation collection is merged on its own, and one that throws is skipped.
    ''' Relationship merges raise no AfterMerge.
    ''' </summary>
    Public Sub Merge(ByVal relationshipGroups As RelationGroupCollection)
        'RelationshipGroup is the main Relationshipgroup object and the relationshipGroup(Or dataSources) is merged into it
        For Each relationshipGroup As IRelationNodeCollection In relationshipGroups
            Try
                Me.RelationshipGroups.Merge(relationshipGroup)
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Each group goes through the single-collection Merge, so it is matched by ID. An exception
    ''' from one group is discarded and the loop continues.
    ''' </summary>
    Public Sub Merge(ByVal dataGroups As DataGroupCollection(Of IDataItemCollection))

        ' dataGroups is the main Datagroup object and the array dataGroups() is merged into it

        For Each dataGroup As IDataItemCollection In dataGroups
            Try
                Merge(dataGroup)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Setting groups are enumerated as IDataItemCollection, but the TypeOf test in the
    ''' single-collection Merge still sends them to SettingGroups.
    ''' </summary>
    Public Sub Merge(ByVal settingGroups As DataGroupCollection(Of ISettingItemCollection))

        ' dataGroups is the main Datagroup object and the array settingGroups() is merged into it

        For Each settingGroup As IDataItemCollection In settingGroups
            Try
                Merge(settingGroup)
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Each item is looked up through the DataGroups indexer with the item itself, then merged; an
    ''' item whose lookup or merge throws is skipped.
    ''' </summary>
    Public Sub Merge(ByVal dataItems As System.Collections.ObjectModel.Collection(Of IDataItem))
        For Each it As IDataItem In dataItems
            Try
                DataGroups(it).Merge(it)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Sub _dataGroups_BeforeMergeItem(ByVal sender As Object, ByVal e As MergeItemEventArgs) Handles _dataGroups.BeforeMergeItem
        RaiseEvent BeforeMergeItem(sender, e)
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the flag out of XmlSerializer output. The getter returns True at the first
    ''' dirty group in either collection. The setter pushes the same value to every group, so
    ''' setting False clears them all.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property IsDirty() As Boolean
        Get
            If Not Me.DataGroups Is Nothing AndAlso Me.DataGroups.Count > 0 Then
                For Each o As IDataItemCollection In Me.DataGroups
                    If o.IsDirty = True Then
                        Return True
                    End If
                Next
            End If
            If Not Me.SettingGroups Is Nothing AndAlso Me.SettingGroups.Count > 0 Then
                For Each o As IDataItemCollection In Me.SettingGroups
                    If o.IsDirty = True Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If Not Me.DataGroups Is Nothing Then
                For Each o As IDataItemCollection In Me.DataGroups
                    o.IsDirty = value
                Next
            End If
            If Not Me.SettingGroups Is Nothing Then
                For Each o As IDataItemCollection In Me.SettingGroups
                    o.IsDirty = value
                Next
            End If
        End Set
    End Property
End Class
