Imports System.IO
Imports System.Reflection
Imports Renvetro.Core.Product
Imports Renvetro.Document
Imports Xunit

Public Class ProductTests

    ' The product's resources as the main program embeds them.
    Private Shared Function NewProduct() As Product
        ' Loads the main "Renvetro" assembly by name and builds the product from the resource
        ' groups read out of it.
        Return New Product(Product.GetResourceGroups(Assembly.Load("Renvetro")))
    End Function

    ' A plan that starts from the product's seed, as the plan documents do.
    Private Class SeedPlan
        Implements IDocument

        ''' <summary>
        ''' These events are declared to satisfy IDocument; this class raises only GetSeedDocument
        ''' and OnClose.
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

        ''' <summary>
        ''' The seed named "Default.xml" is requested through GetSeedDocument. The handler supplies
        ''' seed.Stream, and a new model is opened from that stream, so the plan's content comes
        ''' from the product's seed and Filename is ignored.
        ''' </summary>
        Public Sub SoftStartNew(Filename As String) Implements IDocument.SoftStartNew
            Dim seed As New SeedDocumentEventArgs("Default.xml")
            RaiseEvent GetSeedDocument(Me, seed)
            ContentModel = New Renvetro.Data.Fenbetix.FenbeTixModel
            ContentModel.OpenDocument(seed.Stream, False)
        End Sub
        ''' <summary>
        ''' A new plan starts the same way as a soft start.
        ''' </summary>
        Public Sub StartNew(Filename As String) Implements IDocument.StartNew
            SoftStartNew(Filename)
        End Sub
        ''' <summary>
        ''' The remaining members do nothing or return Nothing, because the test only creates a
        ''' plan.
        ''' </summary>
        Public Sub FinishSoftStartNew() Implements IDocument.FinishSoftStartNew
        End Sub
        Public Sub Open(Filename As String, Optional FullHydration As Boolean = True) Implements IDocument.Open
        End Sub
        Public Sub SoftOpen(Filename As String, Optional FullHydration As Boolean = False) Implements IDocument.SoftOpen
        End Sub
        Public Sub FinishSoftOpen(Filename As String, Instructions As List(Of IDelayedInstruction)) Implements IDocument.FinishSoftOpen
        End Sub
        Public Sub Close() Implements IDocument.Close
            RaiseEvent OnClose(Me, EventArgs.Empty)
        End Sub
        Public Sub Save(Filename As String) Implements IDocument.Save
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

    ' A new plan is made through the document context from the product's resources: the
    ' document class for new plans, its seed, the item types and the product's stamp.
    <Fact>
    Public Sub NewPlanIsCreatedFromTheProductsResources()
        Dim product As Product = NewProduct()
        ' The plan document part stands in through the product's own services.
        product.ServiceLocator.Add("PackagedPlanDocument", New Renvetro.Xamlish.XamlishReader(GetType(SeedPlan)))
        ' The observer links a new document context to the product, so the context draws its
        ' document class, seed and types from the product's resources.
        Dim observer As New DocumentObserver(New DocumentContext, product)

        ' CreateDocument returns True when the new plan was made.
        Assert.True(observer.DocumentContext.CreateDocument(String.Empty))

        Dim plan As IDocument = observer.DocumentContext.CurrentDocument
        ' The plan must be the SeedPlan class registered above, not another document class.
        Assert.IsType(Of SeedPlan)(plan)
        Dim info As Renvetro.Data.ISettingItemCollection = plan.ContentModel.Data.SettingGroups("PlanInfo")
        ' The PlanInfo settings carry the product's stamp: both Product and StartupFamily read
        ' "Renvetro".
        Assert.Equal("Renvetro", info("Product").Value)
        Assert.Equal("Renvetro", info("StartupFamily").Value)
        ' The groups list the very type objects that the product's types list holds.
        Assert.Same(plan.DataItemInfo.DataTypes("Topics"), plan.DataItemInfo.DataGroups("TextGroup")(2))
        Assert.Equal("Standard Plan", product.Templates(0).Name)
    End Sub

    <Fact>
    Public Sub UnknownExtensionHasNoDocumentClass()
        ' No document class exists for ".txt", so Nothing is returned.
        Assert.Null(NewProduct().GetDocumentObject(".txt"))
    End Sub

End Class
