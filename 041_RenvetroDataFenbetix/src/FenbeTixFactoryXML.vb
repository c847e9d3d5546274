Imports Renvetro.Expert
Imports Renvetro.Data.Media
Imports Renvetro.Data.Sections

''' <summary>
''' Builds the plan model held in _fenbeTixModel from a loaded plan document. Every group it creates
''' is added to that model and is not handed back to a caller.
''' </summary>
Public Class FenbeTixFactoryXML
    Inherits DataFactoryXML
    Private _fenbeTixModel As FenbeTixModel

    Public Sub New(ByVal fenbeTixModel As FenbeTixModel)
        _fenbeTixModel = fenbeTixModel
    End Sub

    ''' <summary>
    ''' The groups and relationships must be loaded before the default-section checks, because those
    ''' checks index "Sections", "TOCSections" and "Main". The appendix check runs first because it
    ''' only adds when Sections is empty, and the Introduction and PlanBody checks would fill it. An
    ''' exception in any step is not rethrown, so the steps after it are skipped and the model stays
    ''' partly loaded.
    ''' </summary>
    Public Overloads Sub InitDefaultDataModel(ByVal xmlDocument As System.Xml.XmlDocument, ByVal fullHydration As Boolean)
        Try
            InitDefaultDataGroups(xmlDocument)
            InitDefaultSettingGroups(xmlDocument)
            InitRelationshipGroups(xmlDocument)
            CheckForSectionAppendixObject()
            CheckForTOCSectionObject()
            CheckForIntroductionSectionObject()
            CheckForPlanBodySectionObject()
            ' The rules model and outlines are built only on a full load. A light load stops after
            ' data, settings, relationships and default sections.
            If fullHydration Then
                InitializeExpertModel()
                InitializeOutlines()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The appendix is seeded only when the Sections group is empty. Any existing section, appendix
    ''' or not, skips it.
    ''' </summary>
    Private Sub CheckForSectionAppendixObject()
        ' Make sure the Sections group has an appendix.
        If _fenbeTixModel.Data.DataGroups("Sections").Count > 0 Then
            Return
        End If

        Dim appendix As SectionItem

        Dim newAppendixID As String = "Appendix"
        ' When the Main relationship tree already holds a node with this fixed ID, the new item
        ' takes that ID so it matches the node. Otherwise it is keyed "Appendix".
        If (_fenbeTixModel.Data.RelationshipGroups("Main").SelectSingleNode("40000000000000000000000000000004") IsNot Nothing) Then
            newAppendixID = "40000000000000000000000000000004"
        End If

        appendix = _fenbeTixModel.Data.DataGroups("Sections").Add(newAppendixID)
        appendix.Title = "Appendix"
        _fenbeTixModel.Data.DataGroups("Sections").Save(appendix)
    End Sub

    ''' <summary>
    ''' The TOC item is added only when TOCSections is empty. Its key "TOC" matches the node the
    ''' legacy relationship conversion creates in TOCSections.
    ''' </summary>
    Private Sub CheckForTOCSectionObject()
        ' Make sure the TOCSections group has the initial TOC topic.
        If _fenbeTixModel.Data.DataGroups("TOCSections").Count > 0 Then
            Return
        End If

        Dim toc As TOCSectionItem

        toc = _fenbeTixModel.Data.DataGroups("TOCSections").Add("TOC")
        toc.Title = "Table of Contents"
        toc.Save()
    End Sub

    ''' <summary>
    ''' The key "Introduction" matches the top node the legacy relationship conversion creates.
    ''' </summary>
    Private Sub CheckForIntroductionSectionObject()
        ' Make sure the Sections group has an introduction object.
        If _fenbeTixModel.Data.DataGroups("Sections").Contains("Introduction") Then
            Return
        End If

        Dim introduction As SectionItem

        introduction = _fenbeTixModel.Data.DataGroups("Sections").Add("Introduction")
        introduction.Title = "Introduction"
        introduction.Save()
    End Sub

    ''' <summary>
    ''' The key "PlanBody" matches the top node the legacy relationship conversion creates.
    ''' </summary>
    Private Sub CheckForPlanBodySectionObject()
        ' Make sure the Sections group has a planBody instance.
        If _fenbeTixModel.Data.DataGroups("Sections").Contains("PlanBody") Then
            Return
        End If

        Dim planBody As SectionItem

        planBody = _fenbeTixModel.Data.DataGroups("Sections").Add("PlanBody")
        planBody.Title = "Plan Body"
        planBody.Save()
    End Sub

    ''' <summary>
    ''' Builds one outline per relationship group, carrying that group's ID, so outlines and
    ''' relationship groups pair by ID. An exception stops the remaining groups, and outlines
    ''' already added stay.
    ''' </summary>
    Public Overrides Sub InitializeOutlines()
        ' Initializes the outline group in the FenbeTixModel
        Try
            For Each relationships As IRelationNodeCollection In _fenbeTixModel.Data.RelationshipGroups
                Dim newOutlineFactory As New OutlineFactory(Of OutlineNode)(_fenbeTixModel, relationships, _fenbeTixModel.Data.SettingGroups.Item("PlanSettings"))
                Dim outlineModel As IOutlineNodeCollection = newOutlineFactory.CreateNodeCollection
                outlineModel.ID = relationships.ID
                _fenbeTixModel.OutlineGroups.Add(outlineModel)
            Next relationships
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces any previous ExpertModel with a new one whose fact groups are the setting and data
    ''' groups of the plan.
    ''' </summary>
    Public Overrides Sub InitializeExpertModel()
        ' import groups from fenbetix into the fenbeTixModel.ExpertsModel.FactGroups
        ' These Fact Groups should not in fenbetix directly... these are a facade on the fenbetix
        RemoveHandler _fenbeTixModel.Data.AfterMerge, AddressOf _fenbeTixModel.NotifyAfterMerge
        ' The RemoveHandler just above means a repeat call still leaves a single NotifyAfterMerge
        ' subscription.
        AddHandler _fenbeTixModel.Data.AfterMerge, AddressOf _fenbeTixModel.NotifyAfterMerge
        _fenbeTixModel.ExpertModel = New ExpertModel
        With _fenbeTixModel.ExpertModel

            ' Initialize the factGroups
            .FactGroups.Add(_fenbeTixModel.Data.SettingGroups.Item("PlanSettings"))
            _fenbeTixModel.Data.SettingGroups.Item("PlanSettings").UseFactChangedEvent = True
            AddHandler _fenbeTixModel.Data.SettingGroups.Item("PlanSettings").FactChanged, AddressOf .NotifyFactChanged

            'Conditionally initialize the TableSetting value
            If Not (_fenbeTixModel.Data.SettingGroups.Item("TableSettings").Contains("CurrencySymbol")) Then
                ' Moves a value stored under the lowercase key "currencysymbol" to
                ' "CurrencySymbol". When neither key exists, the wrapper is saved with whatever
                ' default it supplies.
                Dim CurrencySymbol As String = Nothing

                ' see if the old currencysymbol tag is stored in the XML
                If _fenbeTixModel.Data.SettingGroups.Item("TableSettings").Contains("currencysymbol") Then
                    CurrencySymbol = CType(_fenbeTixModel.Data.SettingGroups.Item("TableSettings").Item("currencysymbol"), NameValueItem).Value
                End If

                Dim tableSettingWrapper As New TableSettingsWrapper(_fenbeTixModel.Data.SettingGroups.Item("TableSettings"))
                If (CurrencySymbol IsNot Nothing) Then
                    tableSettingWrapper.CurrencySymbol = CurrencySymbol
                End If
                tableSettingWrapper.Save()
            End If

            ' The currency save above happens before events are turned on and the handler is
            ' attached, so it never reaches NotifyFactChanged.
            .FactGroups.Add(_fenbeTixModel.Data.SettingGroups.Item("TableSettings"))
            _fenbeTixModel.Data.SettingGroups.Item("TableSettings").UseFactChangedEvent = True
            AddHandler _fenbeTixModel.Data.SettingGroups.Item("TableSettings").FactChanged, AddressOf .NotifyFactChanged

            .FactGroups.Add(_fenbeTixModel.Data.SettingGroups.Item("TaskSettings"))
            _fenbeTixModel.Data.SettingGroups.Item("TaskSettings").UseFactChangedEvent = True
            AddHandler _fenbeTixModel.Data.SettingGroups.Item("TaskSettings").FactChanged, AddressOf .NotifyFactChanged

            ' PlanInfo gets fact events turned on and a NotifyFactChanged handler, like the three
            ' groups above.
            .FactGroups.Add(_fenbeTixModel.Data.SettingGroups.Item("PlanInfo"))
            _fenbeTixModel.Data.SettingGroups.Item("PlanInfo").UseFactChangedEvent = True
            AddHandler _fenbeTixModel.Data.SettingGroups.Item("PlanInfo").FactChanged, AddressOf .NotifyFactChanged

            ' Every data group loaded so far also becomes a fact group.
            For Each factCollection As IDataItemCollection In _fenbeTixModel.Data.DataGroups
                .FactGroups.Add(factCollection)
            Next factCollection

        End With

    End Sub

    ''' <summary>
    ''' Each group is looked for at its old location, then at DataGroups/&lt;name&gt;, which is
    ''' created in the document when absent. So each group exists afterwards, empty when the file
    ''' had none.
    ''' </summary>
    Private Sub InitDefaultDataGroups(ByVal xmlDocument As System.Xml.XmlDocument)

        InitDataGroup("Text", "DataGroups/Text", "Text", "TextItem", GetType(TextItem), xmlDocument)
        InitDataGroup("Sections", "DataGroups/Sections", "Sections", "SectionItem", GetType(SectionItem), xmlDocument)
        InitDataGroup("TOCSections", "DataGroups/TOCSections", "TOCSections", "TOCSectionItem", GetType(TOCSectionItem), xmlDocument)
        InitDataGroup("Topics", "DataGroups/Topics", "Topics", "TopicItem", GetType(TopicItem), xmlDocument)
        InitDataGroup("Tables", "DataGroups/Tables", "Tables", "TableItem", GetType(TableItem), xmlDocument)

        InitDataGroup("Charts", "DataGroups/Charts", "Charts", "ChartItem", GetType(ChartItem), xmlDocument)
        ' OrgChart loading is caught on its own, so a failure here does not stop the setting and
        ' relationship steps that follow.
        Try
            InitDataGroup("OrganizationalCharts", "DataGroups/OrganizationalCharts", "OrganizationalCharts", "OrgChartItem", GetType(OrgChartItem), xmlDocument)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The old path is searched without seeding, so a missing old group leaves the document
    ''' unchanged. Only the new path is ever created.
    ''' </summary>
    Private Function InitDataGroup(ByVal oldCore8Path As String, ByVal newPath As String, ByVal ID As String, ByVal baseName As String, _
    ByVal typeIDataItem As Type, ByVal xmlDocument As System.Xml.XmlDocument) As IDataItemCollection

        Dim groupElement As System.Xml.XmlElement
        groupElement = GetGroupElement(oldCore8Path, xmlDocument.DocumentElement, False)
        ' Look for the new location
        If groupElement Is Nothing Then
            groupElement = GetGroupElement(newPath, xmlDocument.DocumentElement, True)
        End If

        If Not (groupElement Is Nothing) Then
            Dim dataItemCollection As IDataItemCollection
            dataItemCollection = GetDataItemCollection(ID, baseName, typeIDataItem, groupElement)
            If Not (dataItemCollection Is Nothing) Then
                _fenbeTixModel.Data.DataGroups.Add(dataItemCollection)
            End If
            Return dataItemCollection
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' The older per-group layout is read when the root holds PlanSettings itself, as an old plan
    ''' does even after it was saved with the groups seeded under SettingGroups, or has no
    ''' SettingGroups child. Otherwise the generic schema is read.
    ''' </summary>
    Private Sub InitDefaultSettingGroups(ByVal xmlDocument As System.Xml.XmlDocument)
        ' First, try finding the OLD settings. This will correctly decide which planSettings data persistence method to use.
        Dim groupsElement As System.Xml.XmlElement
        groupsElement = GetGroupElement("SettingGroups", xmlDocument.DocumentElement, False)

        If groupsElement Is Nothing OrElse GetGroupElement("PlanSettings", xmlDocument.DocumentElement, False) IsNot Nothing Then
            ' OLD== VB6 based schema
            InitDefaultSettingGroupsOldSchema(xmlDocument)
        Else
            ' Must be the generic xml schema

            ' make sure we have a taskSettings element
            If (groupsElement.SelectSingleNode("./TaskSettings") Is Nothing) Then
                ' TaskSettings is created when missing so the group always exists, because
                ' InitializeExpertModel indexes it. The element is built in a scratch document and
                ' then imported, since a node can only be appended to its own document.
                Dim newXMLDocument As System.Xml.XmlDocument = New System.Xml.XmlDocument
                newXMLDocument.LoadXml("<TaskSettings ID=""TaskSettings""/>")
                groupsElement.AppendChild(groupsElement.OwnerDocument.ImportNode(newXMLDocument.DocumentElement, True))
            End If

            Dim settings As ISettingItemCollection
            ' Each child element becomes a settings group keyed by its ID attribute. A child with
            ' no ID gets an empty key.
            For Each groupItem As System.Xml.XmlElement In groupsElement

                'Categorize the data by the ID
                Dim group As String = groupItem.GetAttribute("ID")
                ' TaskSettings, and any group with a Qualifiers element anywhere beneath it, use
                ' SettingItemQualify. The rest use SettingItem.
                If group = "TaskSettings" Then
                    settings = GetSettingItemCollection(group, "Settings", "Setting", GetType(SettingItemQualify), groupItem)
                ElseIf groupItem.SelectSingleNode(".//Qualifiers") IsNot Nothing Then
                    settings = GetSettingItemCollection(group, "Settings", "Setting", GetType(SettingItemQualify), groupItem)
                Else
                    settings = GetSettingItemCollection(group, "Settings", "Setting", GetType(SettingItem), groupItem)
                End If
                If settings IsNot Nothing Then
                    _fenbeTixModel.Data.SettingGroups.Add(settings)
                End If


            Next groupItem
        End If

    End Sub

    ''' <summary>
    ''' Each group is read from its old location or from SettingGroups/&lt;name&gt;, which is
    ''' created when absent. So all nine groups exist afterwards.
    ''' </summary>
    Private Sub InitDefaultSettingGroupsOldSchema(ByVal xmlDocument As System.Xml.XmlDocument)
        InitSettingGroup("PlanSettings", "SettingGroups/PlanSettings", "PlanSettings", "Setting", GetType(SettingItemQualify), xmlDocument)
        InitSettingGroup("TaskSettings", "SettingGroups/TaskSettings", "TaskSettings", "Setting", GetType(SettingItemQualify), xmlDocument)

        InitSettingGroup("OtherSettings/PlanInfo", "SettingGroups/PlanInfo", "PlanInfo", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/TopicSettings", "SettingGroups/TopicSettings", "TopicSettings", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/TableSettings", "SettingGroups/TableSettings", "TableSettings", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/ChartSettings", "SettingGroups/ChartSettings", "ChartSettings", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/PrintSettings", "SettingGroups/PrintSettings", "PrintSettings", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/OrgChartSettings", "SettingGroups/OrgChartSettings", "OrgChartSettings", "Setting", GetType(SettingItem), xmlDocument)
        InitSettingGroup("OtherSettings/PyramidSettings", "SettingGroups/PyramidSettings", "PyramidSettings", "Setting", GetType(SettingItem), xmlDocument)
    End Sub

    Private Sub InitRelationshipGroups(ByVal xmlDocument As System.Xml.XmlDocument)
        Dim nodeList As System.Xml.XmlNodeList
        ' The "//" search finds Relationships elements at any depth, not only under the root.
        nodeList = xmlDocument.DocumentElement.SelectNodes("//Relationships")
        For Each eleRelationships As System.Xml.XmlElement In nodeList
            Dim relationships As RelationNodeCollection = GetRelationships(eleRelationships)

            'HACK: Legacy default named Main
            If relationships.ID Is Nothing Or relationships.ID = "main" Then
                relationships.ID = "Main"
            End If
            _fenbeTixModel.Data.RelationshipGroups.Add(relationships)
        Next eleRelationships
    End Sub

    Private Function InitSettingGroup(ByVal oldCore8Path As String, ByVal newPath As String, ByVal ID As String, ByVal baseName As String, _
    ByVal settingItemType As Type, ByVal xmlDocument As System.Xml.XmlDocument) As ISettingItemCollection

        Dim groupElement As System.Xml.XmlElement
        groupElement = GetGroupElement(oldCore8Path, xmlDocument.DocumentElement, False)
        ' Look for the new location
        If groupElement Is Nothing Then
            groupElement = GetGroupElement(newPath, xmlDocument.DocumentElement, True)
        End If

        If Not (groupElement Is Nothing) Then
            Dim settingItemCollection As ISettingItemCollection
            settingItemCollection = GetSettingItemCollection(ID, "Settings", baseName, settingItemType, groupElement)
            If Not (settingItemCollection Is Nothing) Then
                _fenbeTixModel.Data.SettingGroups.Add(settingItemCollection)
            End If
            Return settingItemCollection
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' For "A/B" this tries ./A/B, then B directly under parentElement. Only the second segment is
    ''' used as the fallback. With Seed, missing segments are created one level at a time and
    ''' existing ones are reused. Example: "SettingGroups/PlanInfo" with neither present produces
    ''' &lt;SettingGroups&gt;&lt;PlanInfo/&gt;&lt;/SettingGroups&gt;.
    ''' </summary>
    Private Function GetGroupElement(ByVal groupName As String, ByVal parentElement As System.Xml.XmlElement, _
    Optional ByVal Seed As Boolean = True) As System.Xml.XmlElement

        Dim groupElement As System.Xml.XmlElement
        Dim xmlDocument As System.Xml.XmlDocument
        Dim pathParts() As String = groupName.Split("/".ToCharArray)
        groupElement = parentElement.SelectSingleNode("./" & groupName)
        If groupElement Is Nothing AndAlso pathParts.Length > 1 Then
            groupElement = parentElement.SelectSingleNode("./" & pathParts(1))
        End If
        If groupElement Is Nothing Then
            If Seed Then
                If pathParts.Length > 1 Then
                    ' In case of multiple path parts, loop through each and recursively call this function, seeding the group element with each iteration
                    Dim currentPathPart As String
                    For Each currentPathPart In pathParts
                        parentElement = GetGroupElement(currentPathPart, parentElement, True)
                    Next currentPathPart
                    ' Change the group element to the last group element found, which should be
                    ' the leaf node indicated by groupName
                    groupElement = parentElement
                Else
                    ' In case of a single path part, just do the add right here
                    xmlDocument = New System.Xml.XmlDocument
                    ' groupName goes into the markup unescaped, so it must be a valid element
                    ' name.
                    xmlDocument.LoadXml("<" & groupName & "/>")
                    groupElement = parentElement.AppendChild(parentElement.OwnerDocument.ImportNode(xmlDocument.DocumentElement, True))
                End If
            End If
        End If

        Return groupElement

    End Function

    ''' <summary>
    ''' ParentChild children mark the legacy flat format, which is converted into a tree. Other
    ''' elements are deserialized directly. An empty ID becomes "Main".
    ''' </summary>
    Private Function GetRelationships(ByVal eleRelationships As System.Xml.XmlElement) As RelationNodeCollection

        Dim relationshipCollection As RelationNodeCollection = Nothing

        ' Interrogate the ID
        Dim id As String = eleRelationships.GetAttribute("ID")

        'HACK: Legacy default named Main
        If id = "" Then id = "Main"

        ' Are these legacy or new
        If eleRelationships.SelectSingleNode("./ParentChild") IsNot Nothing Then
            ' Legacy relationships, try parentChildItems
            ' use an XMLDuplicateKeyedCollection, since it is not guaranteed
            ' that ID will be unique if coming from Core8
            Dim parentChildItems As New Renvetro.Data.Fenbetix.VB6.ParentChildItemCollectionXML(id, "Relationships", "ParentChild", New _
            XMLDuplicateKeyedCollection(Of VB6.ParentChildItem)(eleRelationships, "ParentChild"))
            ' A legacy element with no items returns Nothing.
            If parentChildItems.Count > 0 Then
                relationshipCollection = GetRelationNodeCollection(parentChildItems)
            End If
        Else
            relationshipCollection = GetRelationNodeCollection(eleRelationships)
        End If

        Return relationshipCollection

    End Function

    Public Function GetRelationNodeCollection(ByVal relationshipsXML As System.Xml.XmlElement) As RelationNodeCollection

        Dim relationshipCollection As RelationNodeCollection

        ' New relationship structure
        relationshipCollection = New RelationNodeCollection()
        relationshipCollection.Deserialize(relationshipsXML)
        ' The save strategy is given the same element the nodes were read from.
        relationshipCollection.SaveRelationNodesStrategy = New SaveRelationNodesXML(relationshipsXML)

        Return relationshipCollection

    End Function

    ''' <summary>
    ''' Builds fixed top nodes Introduction, TOC and PlanBody, then places rows whose parent node
    ''' already exists, over at most five passes.
    ''' </summary>
    Public Function GetRelationNodeCollection(ByVal relationshipItems As VB6.ParentChildItemCollectionXML) As RelationNodeCollection

        Dim relationshipCollection As New RelationNodeCollection()

        relationshipCollection.ID = relationshipItems.ID

        ' Copy relationshipItems into an array for sorting
        Dim AryRelationshipItems(relationshipItems.Count() - 1) As VB6.ParentChildItem
        relationshipItems.CopyTo(AryRelationshipItems, 0)
        ' Sort
        Array.Sort(AryRelationshipItems)

        Dim relationIntroduction As RelationNode = relationshipCollection.Add("Introduction", "Sections")
        Dim relationTOC As RelationNode = relationshipCollection.Add("TOC", "TOCSections")
        Dim relationBody As RelationNode = relationshipCollection.Add("PlanBody", "Sections")

        Dim AryRelationshipItemsRemnant() As VB6.ParentChildItem = Nothing
        ' Need to limit the number of iterations in case the relationships
        ' object is corrupt. This will prevent an infinite loop.
        Dim IteratorCount As Integer = 0
        Dim parentChildItem As VB6.ParentChildItem
        ' Each pass can place one more level of a chain listed child-first. Rows whose parent is
        ' still missing after the fifth pass are dropped from the tree.
        While IteratorCount <> 5

            IteratorCount = IteratorCount + 1

            Dim parentChildItemGroupID As String
            For Each parentChildItem In AryRelationshipItems

                ' Catch corrupt items
                If parentChildItem Is Nothing Then Continue For
                ' A row with an unknown Type is skipped and never retried.
                parentChildItemGroupID = getParentChildItemGroupID(parentChildItem.Type)
                ' Catch corrupt items
                If parentChildItemGroupID = "" Then Continue For

                ' If the ParentChildItem is an orphan, add it to the
                ' Introduction node, the sections or the PlanBody node, depending on the item's ID and group
                If parentChildItem.ParentID = "" Then

                    Select Case parentChildItem.ID
                        ' These IDs go under Introduction whatever their group.
                        Case "40000000000000000000000000000001", "40000000000000000000000000000002", "CoverPage", "LegalPage"
                            ' Items go in the Introduction node
                            relationIntroduction.Nodes.Add(parentChildItem.ID, parentChildItemGroupID)
                        Case Else
                            ' Orphan sections become top-level nodes beside the fixed three. All
                            ' other orphans go under PlanBody.
                            If parentChildItemGroupID = "Sections" Then
                                relationshipCollection.Add(parentChildItem.ID, parentChildItemGroupID)
                            Else
                                relationBody.Nodes.Add(parentChildItem.ID, parentChildItemGroupID)
                            End If
                    End Select
                Else
                    ' Is The PCI in the relationshipCollection?
                    Dim parentNode As RelationNode = relationshipCollection.SelectSingleNode(parentChildItem.ParentID)
                    If parentNode Is Nothing Then
                        ' Unplaced rows keep their sorted order for the next pass.
                        If AryRelationshipItemsRemnant Is Nothing Then
                            ReDim AryRelationshipItemsRemnant(0)
                        Else
                            ReDim Preserve AryRelationshipItemsRemnant(AryRelationshipItemsRemnant.Length())
                        End If
                        AryRelationshipItemsRemnant(AryRelationshipItemsRemnant.Length() - 1) = parentChildItem
                        ' Add remnant to array of remnants
                        ' It could be a subTopic whose parent has not yet been added;
                        ' it is tried again on the next pass.
                    Else
                        ' Add to the relationshipCollection
                        Dim RelationChildNode As RelationNode = parentNode.Nodes.Add(parentChildItem.ID, parentChildItemGroupID)
                    End If
                End If
            Next parentChildItem
            ' If the array of remnants is empty then we're done
            If AryRelationshipItemsRemnant Is Nothing Then
                ' No work to do here
                Exit While
            Else

                ' Copy remnants array to relationshipItems array and clear out remnants array for next go around
                AryRelationshipItems = AryRelationshipItemsRemnant
                ' The next pass reprocesses only the rows not placed yet.
                AryRelationshipItemsRemnant = Nothing
                ' Loop back thru!

            End If

        End While

        Return relationshipCollection

    End Function

    ''' <summary>
    ''' Maps a legacy Type, ignoring case, to its data group. Cover and legal pages map to Topics.
    ''' Any other type gives "", which makes the caller skip the row.
    ''' </summary>
    Private Function getParentChildItemGroupID(ByVal typeID As String) As String

        Select Case typeID.ToLower
            Case "topic" : Return "Topics"

            Case "table" : Return "Tables"

            Case "chart" : Return "Charts"

            Case "coverpage" : Return "Topics"

            Case "legalpage" : Return "Topics"

            Case "appendix" : Return "Sections"

            Case "orgchart" : Return "OrganizationalCharts"

        End Select
        Return ""

    End Function

End Class
