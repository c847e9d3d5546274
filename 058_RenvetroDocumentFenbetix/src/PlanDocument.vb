' Joins a plan's data document and the spreadsheet workbook kept beside it into one document
' object. Opening and starting new each run in two phases. SoftOpen or SoftStartNew builds a fresh
' FenbeTixModel from the data file, a template or the seed stream. FinishSoftOpen or
' FinishSoftStartNew then picks a workbook (the file beside the plan or template, else the seed
' Default.xls) and passes it to PostInitDocument, which rebuilds the spreadsheet model and table
' manager. Saving flushes table data into the data document first, then writes the data and, for
' file saves, the workbook too.
Imports System.ComponentModel
Imports Renvetro.Data.Fenbetix
Imports Renvetro.Tables.Definitions
Imports Renvetro.Charts.Definitions
Imports Renvetro.Tables.SSGear
Imports Renvetro.Charts
Imports Renvetro.Charts.Fenbetix

Public Class PlanDocument
    Implements IPlanDocument, INotifyPropertyChanged

    Public Event AfterOpen(ByVal sender As Object, ByVal e As EventArgs) Implements IDocument.AfterOpen
    Public Event OnClose(ByVal sender As Object, ByVal e As EventArgs) Implements IDocument.OnClose
    Public Event GetSeedDocument(ByVal sender As Object, ByVal e As SeedDocumentEventArgs) Implements IDocument.GetSeedDocument
    Public Event UpdateProgress(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Implements IDocument.UpdateProgress
    Public Event WorkbookChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IPlanDocument.WorkbookChanged

    ''' <summary>
    ''' Extension of the workbook file that sits beside a plan or template, given without a leading
    ''' dot; GetSpreadsheetFilename keeps the dot from the base name.
    ''' </summary>
    Public SpreadsheetExtension As String

    ''' <summary>
    ''' Model holding every loaded document; SoftOpen and SoftStartNew replace it, and Close clears
    ''' it.
    ''' </summary>
    Protected FenbeTixModel As Data.Fenbetix.FenbeTixModel

    ''' <summary>
    ''' Declared WithEvents so that _SpreadsheetModel_ProgressChanged follows whichever model
    ''' PostInitDocument assigned last.
    ''' </summary>
    Private WithEvents _SpreadsheetModel As SpreadsheetModel

    ''' <summary>
    ''' Rebuilt with each new spreadsheet model; it moves table data between the workbook and the
    ''' plan's Tables data group.
    ''' </summary>
    Private _TableDataManager As TableDataManager

    ''' <summary>
    ''' The PlanSettings DocumentType setting, held WithEvents so that a change to its Value raises
    ''' CurrentOutlineChanged; it stays Nothing when the plan has no such setting.
    ''' </summary>
    Private WithEvents DocumentType As Data.SettingItem

    ''' <summary>
    ''' Version stamped on new plans, and on opened plans whose document carries no version.
    ''' </summary>
    Private Const DocumentVersion As String = "10"

    ''' <summary>
    ''' Raises GetSeedDocument synchronously and returns whatever stream a handler put into the
    ''' args, so the host supplies the Default.xml and Default.xls seeds.
    ''' </summary>
    Protected Function GetSeedStream(ByVal Id As String) As System.IO.Stream
        Dim seedArgs As New SeedDocumentEventArgs(Id)
        RaiseEvent GetSeedDocument(Me, seedArgs)
        Return seedArgs.Stream
    End Function

    Public ReadOnly Property TableDataManager As TableDataManager
        Get
            Return _TableDataManager
        End Get
    End Property

    ''' <summary>
    ''' OnClose is raised first, while handlers can still use the models; afterwards the model
    ''' fields are Nothing until a new open or start rebuilds them.
    ''' </summary>
    Public Sub Close() Implements IDocument.Close
        RaiseEvent OnClose(Me, EventArgs.Empty)

        If Not DocumentType Is Nothing Then
            DocumentType.RemoveHandlerForRefresh()
        End If

        FenbeTixModel.Documents.Close()
        FenbeTixModel = Nothing

        _SpreadsheetModel.Dispose()
        _SpreadsheetModel = Nothing

        _TableDataManager.Dispose()
        _TableDataManager = Nothing
    End Sub

    Public Property ContentModel As Data.ContentModel Implements IDocument.ContentModel
        Get
            Return FenbeTixModel
        End Get
        Set(ByVal value As Data.ContentModel)
            FenbeTixModel = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces everything after the last dot with the extension: "plan.dat" with "xls" gives
    ''' "plan.xls". With no dot, LastIndexOf returns -1, the Substring is empty and the result is
    ''' just "xls".
    ''' </summary>
    Private Shared Function GetSpreadsheetFilename(ByVal BaseFilename As String, ByVal SpreadsheetExtension As String) As String
        Return BaseFilename.Substring(0, BaseFilename.LastIndexOf(".") + 1) + SpreadsheetExtension
    End Function

    ''' <summary>
    ''' Runs both phases in one call. Passing Nothing as the instructions means the workbook beside
    ''' Filename is used, unless Filename is empty.
    ''' </summary>
    Public Sub Open(ByVal Filename As String, _
                    Optional ByVal FullHydration As Boolean = True) Implements IDocument.Open
        SoftOpen(Filename, FullHydration)
        FinishSoftOpen(Filename, Nothing)
    End Sub

    ''' <summary>
    ''' Loads the data file into a new model. When OpenDocument returns Nothing, the file is probed
    ''' with Jet: a failed connection gives a plain DocumentOpeningError, and a successful one gives
    ''' the error built with True.
    ''' </summary>
    Public Overridable Sub SoftOpen(ByVal Filename As String, Optional ByVal FullHydration As Boolean = False) Implements IDocument.SoftOpen
        FenbeTixModel = New Data.Fenbetix.FenbeTixModel
        If FenbeTixModel.OpenDocument(Filename, FullHydration) Is Nothing Then
            ' Mono has no OLE DB (its connection throws even when finalized), so no Jet provider
            ' can probe the file: it is not taken for a legacy plan.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New Document.DocumentOpeningError()
            Dim dataConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Filename + ";Jet OLEDB:Database Password=YOUR_DATABASE_PASSWORD"
            Dim dataConnection As New OleDb.OleDbConnection(dataConnectionString)
            Try
                dataConnection.Open()
                'We could open it; this is a decryption issue. Treat it as such.
            Catch ex As Exception
                Throw New Document.DocumentOpeningError()
            Finally
                dataConnection.Close()
            End Try
            Throw New Document.DocumentOpeningError(True)
        End If

        Dim version As String
        ' A document with no version is recorded as DocumentVersion, so every successful open
        ' fills the PlanInfo DocumentVersion setting.
        If String.IsNullOrEmpty(FenbeTixModel.Documents.Item(0).Version) Then
            version = DocumentVersion
        Else
            version = FenbeTixModel.Documents.Item(0).Version
        End If
        FenbeTixModel.Data.SettingGroups.Item("PlanInfo").Add("DocumentVersion", version)
    End Sub

    Protected Function GetDefaultWorkbook() As Data.IDocument
        Return FenbeTixModel.OpenDocument(GetSeedStream("Default.xls"))
    End Function

    Protected Overridable Function OpenWorkbook(ByVal Filename As String) As Data.IDocument
        Dim SpreadsheetFilename As String = GetSpreadsheetFilename(Filename, SpreadsheetExtension)
        If My.Computer.FileSystem.FileExists(SpreadsheetFilename) Then
            Return FenbeTixModel.OpenDocument(SpreadsheetFilename)
        Else
            Return Nothing
        End If
    End Function

    Public Overridable Sub FinishSoftOpen(ByVal Filename As String, ByVal Instructions As List(Of IDelayedInstruction)) Implements IDocument.FinishSoftOpen
        ' Registers the workbook type with the model before any workbook is opened below.
        FenbeTixModel.Documents.DocTypes.Add(GetType(XLSDocument))
        ' The data document must have loaded; without one the open fails here.
        If Not DataDocument Is Nothing Then
            Dim reset As Boolean = False

            ' Any ResetWorkbookInstruction among the delayed instructions asks for the seed
            ' workbook instead of the saved one.
            If Not Instructions Is Nothing Then
                For Each ins As IDelayedInstruction In Instructions
                    If TypeOf (ins) Is ResetWorkbookInstruction Then
                        reset = True
                    End If
                Next
            End If

            ' The 0 converts to False. An empty Filename forces the seed, because no workbook path
            ' can be derived from it.
            If Not reset AndAlso Not String.IsNullOrEmpty(Filename) Then
                reset = 0
            Else
                reset = True
            End If

            Dim spreadsheetDocument As Data.IDocument = Nothing

            If Not reset Then spreadsheetDocument = OpenWorkbook(Filename)

            ' Reached on a reset or when no workbook file sits beside the plan; for example,
            ' plan.dat without plan.xls gets the seed.
            If spreadsheetDocument Is Nothing Then spreadsheetDocument = GetDefaultWorkbook()

            PostInitDocument(spreadsheetDocument)
        Else
            Throw New Document.DocumentOpeningError()
        End If
    End Sub

    ''' <summary>
    ''' The current workbook document is closed and removed before the seed is loaded, because
    ''' SpreadsheetDocument returns the first XLSDocument in the collection.
    ''' </summary>
    Public Sub ResetWorkbook() Implements IPlanDocument.ResetWorkbook
        Dim doc As Data.IDocument = SpreadsheetDocument
        doc.Close()
        FenbeTixModel.Documents.Remove(doc)
        PostInitDocument(GetDefaultWorkbook())

        ' Raised once the new models exist, so listeners read the replacement SpreadsheetModel and
        ' TableDefinitions.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("SpreadsheetModel"))
        RaiseEvent WorkbookChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Replaces the spreadsheet model and table manager for the given workbook, disposing the old
    ''' ones first; with Nothing it keeps them and only rewires DocumentType.
    ''' </summary>
    Protected Sub PostInitDocument(ByVal SpreadsheetDocument As Data.IDocument)
        If Not SpreadsheetDocument Is Nothing Then
            If Not _SpreadsheetModel Is Nothing Then
                _SpreadsheetModel.Dispose()
            End If

            _SpreadsheetModel = New SpreadsheetModel(SpreadsheetDocument)

            ' Records the value of the workbook's "release" range in PlanInfo as WorkbookVersion.
            FenbeTixModel.Data.SettingGroups.Item("PlanInfo").Add("WorkbookVersion", _SpreadsheetModel.CurrentWorkbook.GetRangeItem("release", False).Value)

            If Not _TableDataManager Is Nothing Then
                _TableDataManager.Dispose()
            End If

            ' Built over the new model, so it must follow the model replacement above; it binds
            ' the workbook to the plan's Tables data group.
            _TableDataManager = New TableDataManager(_SpreadsheetModel, FenbeTixModel.Data.DataGroups("Tables"))

            ' Table data is pushed into the workbook before the PlanSettings subscriptions are
            ' attached.
            _TableDataManager.WorkbookLoadTableData()
            _TableDataManager.InitializeSubscribedSettings(FenbeTixModel.Data.SettingGroups("PlanSettings"))

            ' The plan's currency symbol wins: the workbook is reformatted only when its own
            ' symbol differs, and the handler at the end forwards progress only for the table
            ' currency message.
            Dim CurrencySymbol As String = ContentModel.Data.SettingGroups("TableSettings").Item("CurrencySymbol").Value

            If CurrencySymbol <> _SpreadsheetModel.CurrentWorkbook.CurrencySymbol Then
                _SpreadsheetModel.CurrentWorkbook.ApplyCurrencyFormat(CurrencySymbol)
            End If

            _SpreadsheetModel.CurrentWorkbook.BackgroundCalculation = True
        End If

        ' Runs whether or not a workbook was given; assigning the WithEvents field moves the
        ' PropertyChanged hookup to this setting.
        If FenbeTixModel.Data.SettingGroups("PlanSettings").Contains("DocumentType") Then
            DocumentType = FenbeTixModel.Data.SettingGroups("PlanSettings").Item("DocumentType")
            DocumentType.AddHandlerForRefresh()
        End If
    End Sub

    ''' <summary>
    ''' Stamps a new plan with the current year and month, a fresh Guid Id and DocumentVersion.
    ''' </summary>
    Protected Sub InitNewDocument()
        FenbeTixModel.Data.SettingGroups.Item("PlanSettings").Add("StartingYear", Now.Year)
        FenbeTixModel.Data.SettingGroups.Item("PlanSettings").Add("StartingMonth", Now.Month)
        FenbeTixModel.Data.SettingGroups.Item("PlanInfo").Add("Id", Guid.NewGuid.ToString)
        FenbeTixModel.Data.SettingGroups.Item("PlanInfo").Add("DocumentVersion", DocumentVersion)
    End Sub

    Public Overridable Sub StartNew(ByVal Filename As String) Implements IDocument.StartNew
        SoftStartNew(Filename)
        FinishSoftStartNew()
    End Sub

    ''' <summary>
    ''' The template a new plan is started from, whose workbook FinishSoftStartNew opens; empty
    ''' for the seed.
    ''' </summary>
    Protected TemplateFilename As String

    ''' <summary>
    ''' Remembers the template so that FinishSoftStartNew can find its workbook; an empty name means
    ''' the host's seed Default.xml is used instead.
    ''' </summary>
    Public Overridable Sub SoftStartNew(ByVal Filename As String) Implements IDocument.SoftStartNew
        TemplateFilename = Filename
        If String.IsNullOrEmpty(Filename) Then
            SoftStartNew(GetSeedStream("Default.xml"))
        Else
            SoftStartNew(New IO.FileStream(Filename, IO.FileMode.Open))
        End If
    End Sub

    ''' <summary>
    ''' Each start builds a fresh model from the stream and reports 0 and then 25 percent;
    ''' FinishSoftStartNew reports 50 and 100.
    ''' </summary>
    Private Sub SoftStartNew(ByVal Stream As IO.Stream)
        RaiseEvent UpdateProgress(Me, New ProgressChangedEventArgs(0, Nothing))

        FenbeTixModel = New Data.Fenbetix.FenbeTixModel()
        FenbeTixModel.OpenDocument(Stream, False)

        RaiseEvent UpdateProgress(Me, New ProgressChangedEventArgs(25, Nothing))
    End Sub

    Public Sub FinishSoftStartNew() Implements IDocument.FinishSoftStartNew
        FenbeTixModel.Documents.DocTypes.Add(GetType(XLSDocument))

        ' A template saved with its table numbers brings its own workbook; otherwise, or when
        ' it has none, the seed workbook is used.
        Dim spreadsheetDocument As Data.IDocument = Nothing
        If Not String.IsNullOrEmpty(TemplateFilename) AndAlso FenbeTixModel.Data.SettingGroups("PlanInfo")("TemplateIncludeTables").Value Then spreadsheetDocument = OpenWorkbook(TemplateFilename)
        If spreadsheetDocument Is Nothing Then spreadsheetDocument = GetDefaultWorkbook()

        RaiseEvent UpdateProgress(Me, New ProgressChangedEventArgs(50, Nothing))

        PostInitDocument(spreadsheetDocument)
        ' Called after PostInitDocument, so the new plan's identifiers are set before AfterOpen is
        ' raised.
        InitNewDocument()

        RaiseEvent AfterOpen(Me, EventArgs.Empty)

        RaiseEvent UpdateProgress(Me, New ProgressChangedEventArgs(100, Nothing))
    End Sub

    ''' <summary>
    ''' First FenbetixXMLDocument in the model, or Nothing; this is the plan data that Save writes.
    ''' </summary>
    Protected ReadOnly Property DataDocument() As Data.IDocument
        Get
            For Each doc As Data.IDocument In FenbeTixModel.Documents
                If TypeOf (doc) Is Data.Fenbetix.FenbetixXMLDocument Then
                    Return doc
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' First XLSDocument in the model, or Nothing; ResetWorkbook removes the old one so that this
    ''' finds the replacement.
    ''' </summary>
    Protected ReadOnly Property SpreadsheetDocument() As Data.IDocument
        Get
            For Each doc As Data.IDocument In FenbeTixModel.Documents
                If TypeOf (doc) Is XLSDocument Then
                    Return doc
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Flushes table data from the workbook into the data document, then writes only the data
    ''' document to the stream; the workbook is not included.
    ''' </summary>
    Public Overridable Sub Save(ByVal DataStream As System.IO.Stream) Implements IDocument.Save
        TableDataManager.WorkbookSaveTableDataOptimized()

        DataDocument.Save(DataStream)
    End Sub

    ''' <summary>
    ''' Does the same flush, then writes the data to Filename and the workbook to its sibling, for
    ''' example plan.dat and plan.xls; FileMode.Create overwrites both files.
    ''' </summary>
    Public Overridable Sub Save(ByVal Filename As String) Implements IDocument.Save
        TableDataManager.WorkbookSaveTableDataOptimized()

        Using dataStream As New IO.FileStream(Filename, IO.FileMode.Create, IO.FileAccess.Write)
            DataDocument.Save(dataStream)
        End Using

        Using spreadsheetStream As New IO.FileStream(GetSpreadsheetFilename(Filename, SpreadsheetExtension), IO.FileMode.Create, IO.FileAccess.Write)
            SpreadsheetDocument.Save(spreadsheetStream)
        End Using
    End Sub

    Public ReadOnly Property SpreadsheetModel() As Tables.ISpreadsheetModel Implements IPlanDocument.SpreadsheetModel
        Get
            Return _SpreadsheetModel
        End Get
    End Property

    Private Function ConvertArray(ByVal StringArray() As String) As Int32()
        Return Array.ConvertAll(StringArray, AddressOf Convert.ToInt32)
    End Function

    Private Shared Function FormatVersion(ByVal Version As String) As String
        Dim numbers As Int32() = Array.ConvertAll(Version.Split("."c), AddressOf Convert.ToInt32)
        Return String.Format("{0}.{1:00}.{2:000}", numbers(0), numbers(1), numbers(2))
    End Function

    ''' <summary>
    ''' The current outline is named by the PlanSettings DocumentType value; the setter skips the
    ''' write when the value is unchanged.
    ''' </summary>
    Public Property OutlineId() As String Implements IDocument.OutlineId
        Get
            Return FenbeTixModel.Data.SettingGroups.Item("PlanSettings").Item("DocumentType").Value
        End Get
        Set(ByVal value As String)
            If value <> OutlineId Then
                FenbeTixModel.Data.SettingGroups.Item("PlanSettings").Add("DocumentType", value)
            End If
        End Set
    End Property

    Public Property DataItemInfo As DataItemInfo Implements IDocument.DataItemInfo

    Private _outlineNodesCollections As Dictionary(Of String, Data.IOutlineNodeCollection)

    ''' <summary>
    ''' Built on first read, with one entry per data group of DataItemInfo keyed by its Id, and kept
    ''' until ResetOutlineNodes. DataItemInfo must be set before that first read, and a repeated Id
    ''' makes Dictionary.Add throw.
    ''' </summary>
    Public ReadOnly Property OutlineNodesCollections As Dictionary(Of String, Data.IOutlineNodeCollection) Implements IDocument.OutlineNodesCollections
        Get
            If _outlineNodesCollections Is Nothing Then
                _outlineNodesCollections = New Dictionary(Of String, Data.IOutlineNodeCollection)
                Dim collection As Data.IOutlineNodeCollection
                For Each item As DataGroup In _DataItemInfo.DataGroups
                    collection = item.GetOutlineNodes(FenbeTixModel)
                    _outlineNodesCollections.Add(item.Id, collection)
                Next
            End If
            Return _outlineNodesCollections
        End Get
    End Property

    ''' <summary>
    ''' Follows OutlineId, so it changes whenever DocumentType's Value changes and
    ''' CurrentOutlineChanged fires.
    ''' </summary>
    Public ReadOnly Property CurrentOutline() As Data.IOutlineNodeCollection Implements IDocument.CurrentOutline
        Get
            Return ContentModel.OutlineGroups.Item(Me.OutlineId)
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt on each read from the current spreadsheet model, so callers get definitions for
    ''' whichever workbook is loaded at that moment.
    ''' </summary>
    Public ReadOnly Property ChartDefinitions() As ChartDefinitions Implements IPlanDocument.ChartDefinitions
        Get
            Dim FACTChartStrategy As New FACTChartDefinitionsStrategy
            Dim chartModel As New ChartDefinitionsModel(SpreadsheetModel)
            Return chartModel.GetDefinitions(FACTChartStrategy)
        End Get
    End Property


    ''' <summary>
    ''' Comes from the current table manager, which PostInitDocument replaces with each workbook.
    ''' </summary>
    Public ReadOnly Property TableDefinitions() As TableDefinitions Implements IPlanDocument.TableDefinitions
        Get
            Return _TableDataManager.TableDefinitions
        End Get
    End Property

    ''' <summary>
    ''' Disposes each cached collection that is disposable and then drops the cache, so the next
    ''' OutlineNodesCollections read rebuilds it.
    ''' </summary>
    Public Sub ResetOutlineNodes() Implements IDocument.ResetOutlineNodes
        If Not _outlineNodesCollections Is Nothing Then
            For Each node In _outlineNodesCollections.Values
                If TypeOf (node) Is IDisposable Then
                    DirectCast(node, IDisposable).Dispose()
                End If
            Next
        End If
        _outlineNodesCollections = Nothing
    End Sub

    ''' <summary>
    ''' Kept on the model's data rather than on this object.
    ''' </summary>
    Public Property IsDirty() As Boolean Implements IDocument.IsDirty
        Get
            Return FenbeTixModel.Data.IsDirty
        End Get
        Set(ByVal value As Boolean)
            FenbeTixModel.Data.IsDirty = value
        End Set
    End Property

    ''' <summary>
    ''' Lets derived classes raise AfterOpen, which Visual Basic allows only inside the declaring
    ''' class.
    ''' </summary>
    Protected Sub OnAfterOpen(ByVal e As System.EventArgs)
        RaiseEvent AfterOpen(Me, e)
    End Sub

    Public Event CurrentOutlineChanged(ByVal sender As Object, ByVal e As System.EventArgs) Implements IDocument.CurrentOutlineChanged

    ''' <summary>
    ''' Only a change of Value matters, since CurrentOutline is looked up by that value.
    ''' </summary>
    Private Sub DocumentType_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles DocumentType.PropertyChanged
        If e.PropertyName = "Value" Then
            RaiseEvent CurrentOutlineChanged(Me, EventArgs.Empty)
        End If
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Forwards only the table currency progress to UpdateProgress; any other progress from the
    ''' model is dropped.
    ''' </summary>
    Private Sub _SpreadsheetModel_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles _SpreadsheetModel.ProgressChanged
        If TypeOf (e.UserState) Is String AndAlso DirectCast(e.UserState, String) = "Changing table currency..." Then
            RaiseEvent UpdateProgress(Me, e)
        End If
    End Sub
End Class
