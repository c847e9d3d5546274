Imports System.IO
Imports Renvetro.Document
Imports Xunit

Public Class DocumentContextTests

    ' A plan whose settings live in memory, as a plan document's model holds them once read.
    Private Class TestModel
        Inherits Renvetro.Data.ContentModel

        ''' <summary>
        ''' The model starts with a PlanSettings group whose DocumentType is "Detailed", which
        ''' TestPlan.DocumentType reads.
        ''' </summary>
        Public Sub New()
            Dim settings As New Renvetro.Data.SettingItemCollection(Of Renvetro.Data.SettingItem)
            settings.ID = "PlanSettings"
            settings.Add(New Renvetro.Data.SettingItem("DocumentType", "Detailed"))
            Data.SettingGroups.Add(settings)
        End Sub

        ''' <summary>
        ''' The remaining overrides do nothing or return Nothing; the tests use the model only
        ''' through its setting, data and relationship groups.
        ''' </summary>
        Public Overrides Sub NotifyDocumentCancelEvent(sender As Object, e As Renvetro.Data.DocumentCancelEventArgs)
        End Sub
        Public Overrides Sub NotifyDocumentEvent(Sender As Object, e As Renvetro.Data.DocumentEventArgs)
        End Sub
        Public Overrides Function OpenDocumentInfo(st As Stream) As Renvetro.Data.IDocumentInfo
            Return Nothing
        End Function
        Public Overrides Function OpenDocumentInfo(fileName As String) As Renvetro.Data.IDocumentInfo
            Return Nothing
        End Function
        Public Overrides Function OpenDocument(fileName As String, fullHydration As Boolean) As Renvetro.Data.IDocument
            Return Nothing
        End Function
        Public Overrides Function OpenDocument(st As Stream, fullHydration As Boolean) As Renvetro.Data.IDocument
            Return Nothing
        End Function
        Public Overrides Sub InitializeOutlines()
        End Sub
        Public Overrides Sub InitializeExpertModel()
            ' The ExpertModel is created once; later calls keep the existing one.
            If ExpertModel Is Nothing Then ExpertModel = New Renvetro.Expert.ExpertModel
        End Sub
        Public Overrides Sub NotifyAfterMerge(sender As Object, e As Renvetro.Data.AfterMergeEventArgs)
        End Sub
    End Class

    ' The plan file: its text is the plan's DocumentType.
    Private Class TestPlan
        Implements IDocument

        ''' <summary>
        ''' These events are declared to satisfy IDocument; within this class, only OnClose is
        ''' raised, and that happens in Close.
        ''' </summary>
        Public Event AfterOpen(sender As Object, e As EventArgs) Implements IDocument.AfterOpen
        Public Event OnClose(sender As Object, e As EventArgs) Implements IDocument.OnClose
        Public Event GetSeedDocument(Sender As Object, SeedDocument As SeedDocumentEventArgs) Implements IDocument.GetSeedDocument
        Public Event UpdateProgress(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Implements IDocument.UpdateProgress
        Public Event CurrentOutlineChanged(sender As Object, e As EventArgs) Implements IDocument.CurrentOutlineChanged

        Public Property ContentModel As Renvetro.Data.ContentModel Implements IDocument.ContentModel
        Public Property OutlineId As String Implements IDocument.OutlineId
        Public Property DataItemInfo As DataItemInfo Implements IDocument.DataItemInfo
        Public Property IsDirty As Boolean Implements IDocument.IsDirty

        Public ReadOnly Property DocumentType As String
            Get
                ' This throws if ContentModel is Nothing, that is, before StartNew or Open has
                ' run.
                Return CStr(ContentModel.Data.SettingGroups("PlanSettings")("DocumentType").Value)
            End Get
        End Property

        Public Sub StartNew(Filename As String) Implements IDocument.StartNew
            ' Each StartNew replaces the model with a fresh TestModel, so DocumentType is back to
            ' "Detailed".
            ContentModel = New TestModel
        End Sub
        Public Sub SoftStartNew(Filename As String) Implements IDocument.SoftStartNew
            StartNew(Filename)
        End Sub
        Public Sub FinishSoftStartNew() Implements IDocument.FinishSoftStartNew
        End Sub
        Public Sub Open(Filename As String, Optional FullHydration As Boolean = True) Implements IDocument.Open
            ' Open ignores FullHydration: the file's whole text becomes DocumentType, so a file
            ' holding "Detailed" opens as a Detailed plan.
            ContentModel = New TestModel
            ContentModel.Data.SettingGroups("PlanSettings")("DocumentType").Value = File.ReadAllText(Filename)
        End Sub
        Public Sub SoftOpen(Filename As String, Optional FullHydration As Boolean = False) Implements IDocument.SoftOpen
            ' SoftOpen forwards to Open, and FinishSoftOpen does nothing.
            Open(Filename, FullHydration)
        End Sub
        Public Sub FinishSoftOpen(Filename As String, Instructions As List(Of IDelayedInstruction)) Implements IDocument.FinishSoftOpen
        End Sub
        Public Sub Close() Implements IDocument.Close
            RaiseEvent OnClose(Me, EventArgs.Empty)
        End Sub
        Public Sub Save(Filename As String) Implements IDocument.Save
            ' Saving to a file writes just the DocumentType text, the same format that Open reads
            ' back; saving to a stream writes nothing.
            File.WriteAllText(Filename, DocumentType)
        End Sub
        Public Sub Save(Stream As Stream) Implements IDocument.Save
        End Sub
        Public ReadOnly Property CurrentOutline As Renvetro.Data.IOutlineNodeCollection Implements IDocument.CurrentOutline
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property OutlineNodesCollections As Dictionary(Of String, Renvetro.Data.IOutlineNodeCollection) Implements IDocument.OutlineNodesCollections
            Get
                Return Nothing
            End Get
        End Property
        Public Sub ResetOutlineNodes() Implements IDocument.ResetOutlineNodes
        End Sub
    End Class

    ' The product's side: which document type to make, and the conversion run on open.
    Private Class TestHelper
        Implements IDocumentHelper

        ''' <summary>
        ''' The steps returned as Conversion; each test adds its actions before it opens a plan.
        ''' </summary>
        Public Steps As New DocumentActions

        Public Function GetDocumentObject(Extension As String) As IDocument Implements IDocumentHelper.GetDocumentObject
            ' Every extension gives a new TestPlan.
            Return New TestPlan
        End Function
        Public Function GetDocument(Filename As String, Optional Context As String = "Generic") As IDocument Implements IDocumentHelper.GetDocument
            Return Nothing
        End Function
        Public Sub InitDocument(Document As IDocument) Implements IDocumentHelper.InitDocument
        End Sub
        Public Sub CloseDocument(Document As IDocument) Implements IDocumentHelper.CloseDocument
        End Sub
        Public ReadOnly Property Conversion As IDocumentAction Implements IDocumentHelper.Conversion
            Get
                Return Steps
            End Get
        End Property
        Public ReadOnly Property DefaultRules As Dictionary(Of String, Renvetro.Expert.IRuleCollection) Implements IDocumentHelper.DefaultRules
            Get
                ' Each read builds a new dictionary holding empty Qualifiers and Settings rule
                ' groups.
                Dim rules As New Dictionary(Of String, Renvetro.Expert.IRuleCollection)
                For Each id As String In {"Qualifiers", "Settings"}
                    Dim group As New Renvetro.Data.RuleItemCollection
                    group.ID = id
                    rules.Add(id, group)
                Next
                Return rules
            End Get
        End Property
        Public ReadOnly Property DefaultTriggers As Dictionary(Of String, Renvetro.Expert.ITriggerCollection) Implements IDocumentHelper.DefaultTriggers
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property DocumentInitAction As IDocumentAction Implements IDocumentHelper.DocumentInitAction
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property NewDocumentAction As IDocumentAction Implements IDocumentHelper.NewDocumentAction
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property DataItemInfo As DataItemInfo Implements IDocumentHelper.DataItemInfo
            Get
                Return New DataItemInfo
            End Get
        End Property
        Public Function GetDocumentAction(Reader As System.Xml.XmlReader) As IDocumentAction Implements IDocumentHelper.GetDocumentAction
            Return Nothing
        End Function
        Public ReadOnly Property DocumentRules As DocumentRules Implements IDocumentHelper.DocumentRules
            Get
                Return New DocumentRules
            End Get
        End Property
        Public Property DocumentContext As DocumentContext Implements IDocumentHelper.DocumentContext
    End Class

    Private Shared Function WritePlan(ByVal text As String) As String
        ' A new GUID in the name keeps each plan file unique.
        Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(path, text)
        Return path
    End Function

    <Fact>
    Public Sub ConversionStepsRunOnOpen()
        Dim helper As New TestHelper
        ' OpenPremier runs before ClearFileName; after the open the plan's DocumentType reads
        ' "Complete" instead of "Detailed".
        helper.Steps.Add(New OpenPremier)
        helper.Steps.Add(New ClearFileName)
        ' The observer links the new DocumentContext to the helper, and the tests work through
        ' observer.DocumentContext.
        Dim observer As New DocumentObserver(New DocumentContext, helper)
        Dim path As String = WritePlan("Detailed")

        Assert.True(observer.DocumentContext.OpenDocument(path, "Startup"))

        Dim plan = DirectCast(observer.DocumentContext.CurrentDocument, TestPlan)
        Assert.Equal("Complete", plan.DocumentType)
        ' ClearFileName leaves the converted plan without a path, so Save needs Save As.
        Assert.Equal(String.Empty, observer.DocumentContext.Filename)
        ' A plan that has been opened and converted is not marked dirty.
        Assert.False(plan.IsDirty)
    End Sub

    <Fact>
    Public Sub FailedConversionLeavesNoDocument()
        Dim helper As New TestHelper
        helper.Steps.Add(New OpenPremier)
        ' The second step stands in for a failing conversion, so the open must report False, raise
        ' OpenFailed and keep no current document.
        helper.Steps.Add(New DocumentActionException("cannot convert"))
        Dim observer As New DocumentObserver(New DocumentContext, helper)
        Dim failed As Boolean = False
        AddHandler observer.DocumentContext.OpenFailed, Sub() failed = True

        Assert.False(observer.DocumentContext.OpenDocument(WritePlan("Detailed"), "Startup"))
        Assert.True(failed)
        Assert.Null(observer.DocumentContext.CurrentDocument)
    End Sub

    <Fact>
    Public Sub SaveAsAdoptsThePathAndSaveCopyDoesNot()
        Dim helper As New TestHelper
        Dim context As DocumentContext = New DocumentObserver(New DocumentContext, helper).DocumentContext
        ' CreateDocument goes through the helper, so the new plan is a TestPlan of type
        ' "Detailed".
        Assert.True(context.CreateDocument(Nothing))
        ' The plan is marked dirty so the test can tell that SaveTo keeps the flag and SaveAs
        ' clears it.
        context.CurrentDocument.IsDirty = True

        ' WritePlan("") creates an empty file that the save then overwrites.
        Dim copy As String = WritePlan("")
        ' SaveTo writes a copy but leaves Filename empty and the plan still dirty.
        Assert.True(context.SaveTo(copy))
        Assert.Equal("Detailed", File.ReadAllText(copy))
        Assert.True(context.CurrentDocument.IsDirty)
        Assert.Equal(String.Empty, context.Filename)

        Dim target As String = WritePlan("")
        ' SaveAs adopts the target as Filename, so the plain Save that follows writes to the same
        ' path.
        Assert.True(context.SaveAs(target))
        Assert.Equal(target, context.Filename)
        Assert.False(context.CurrentDocument.IsDirty)
        Assert.True(context.Save())
        Assert.Equal("Detailed", File.ReadAllText(target))
    End Sub

    ' A topic of the plan.
    <System.Xml.Serialization.XmlRoot("TopicItem")> Public Class TopicItem
        Inherits Renvetro.Data.PlanItem
    End Class

    ' Bringing a plan to a new layout drops the items the layout lacks, but keeps the ones the
    ' user added.
    <Fact>
    Public Sub RemoveUnmappedKeepsUserAddedItems()
        Dim xml As New System.Xml.XmlDocument
        ' Two topics sit in the plan: Old, and Mine, which is flagged IsUserAdded; the Detailed
        ' relationships list both of them.
        xml.LoadXml("<FenbeTix><DataGroups><Topics ID=""Topics"">" & _
            "<TopicItem ID=""Old""><Title>Old</Title></TopicItem><TopicItem ID=""Mine""><Title>Mine</Title><IsUserAdded>true</IsUserAdded></TopicItem>" & _
            "</Topics></DataGroups><Relationships ID=""Detailed""><RelationNode ID=""Topics/Old""/><RelationNode ID=""Topics/Mine""/></Relationships></FenbeTix>")
        Dim plan As New TestPlan With {.ContentModel = New TestModel}
        ' DataFactoryXML turns the Topics element into a collection of TopicItem objects with the
        ' ID "Topics".
        plan.ContentModel.Data.DataGroups.Add(New Renvetro.Data.DataFactoryXML().GetDataItemCollection("Topics", "TopicItem", GetType(TopicItem), _
            CType(xml.SelectSingleNode("//Topics"), System.Xml.XmlElement)))
        Dim relations As New Renvetro.Data.RelationNodeCollection
        relations.Deserialize(CType(xml.SelectSingleNode("//Relationships"), System.Xml.XmlElement))
        plan.ContentModel.Data.RelationshipGroups.Add(relations)
        ' The new layout has the Topics group, without these topics.
        Dim layout As New TestModel
        ' The layout's Topics group is built from an empty element, so the layout holds neither
        ' topic.
        layout.Data.DataGroups.Add(New Renvetro.Data.DataFactoryXML().GetDataItemCollection("Topics", "TopicItem", GetType(TopicItem), _
            xml.CreateElement("Topics")))

        ' RemoveUnmapped compares the plan wrapped in the event args with the layout; Old is
        ' dropped and Mine survives because of its user-added flag.
        Call New RemoveUnmapped With {.ContentModel = layout}.Run(New DocumentEventArgs(plan))

        Assert.False(plan.ContentModel.Data.DataGroups("Topics").Contains("Old"))
        Assert.True(plan.ContentModel.Data.DataGroups("Topics").Contains("Mine"))
    End Sub
End Class
