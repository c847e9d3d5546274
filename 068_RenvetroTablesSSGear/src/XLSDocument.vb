' Wraps a SpreadsheetGear workbook as an IDocument. A workbook is opened from a file or a stream
' into a workbook set made for a culture, and saved in Excel8 format to its own path, a new path
' or a stream, each time under the set's lock. Close and every Save raise a cancelable event first
' and a completion event only if not cancelled. Callers reach the workbook through Document, which
' lazily wraps the opened workbook in a Workbook object. When that wrapper reports a CultureName
' different from the set's culture, the workbook is round-tripped through memory into a new set
' for that culture.
Imports Renvetro.Data
Imports SpreadsheetGear
Imports System.ComponentModel
Imports System.IO


''' <summary>
'''    Represents an XLS document (workbook)
''' </summary>
''' <remarks></remarks>
Public Class XLSDocument
    Implements Renvetro.Data.IDocument


#Region " Data Declarations "


    ''' <summary>
    ''' Shared by all locking calls below; replaced when the culture changes and set to Nothing by
    ''' Close.
    ''' </summary>
    Private _workbookSet As SpreadsheetGear.IWorkbookSet
    Private _workbook As SpreadsheetGear.IWorkbook
    ''' <summary>
    ''' Declared WithEvents so the PropertyChanged handler is attached to whatever wrapper is
    ''' assigned here; Open clears it so the next read of Workbook2 wraps the newly opened workbook.
    ''' </summary>
    Private WithEvents _workbook2 As IWorkbook

#End Region

#Region " Constructors "
    Public Sub New()
        WorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet(System.Globalization.CultureInfo.CurrentCulture)
        ' Turning background calculation off keeps recalculation off a separate thread for this
        ' set.
        WorkbookSet.BackgroundCalculation = False
    End Sub

    ''' <summary>
    '''    Creates a new instance and Opens the workbook (with the given fileName)
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fileName As String)
        ' The parameterless constructor must run first, because Open reads WorkbookSet and would
        ' fail while it is Nothing.
        Me.New()
        Open(fileName)
    End Sub

    ''' <summary>
    '''    Creates a new instance and Opens the workbook from the given stream
    ''' </summary>
    ''' <param name="st"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal st As Stream)
        Me.New()
        Open(st)  'Opens the workbook (from st)
    End Sub
#End Region

#Region " Public Methods "

    Public Overridable Sub Open(ByVal fileName As String) Implements IDocument.Open
        Try
            _workbook = WorkbookSet.Workbooks.Open(fileName)
            ' Any wrapper from a previously opened workbook is dropped here and rebuilt on demand.
            _workbook2 = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Overridable Sub Open(ByVal st As Stream) Implements IDocument.Open
        _workbook = WorkbookSet.Workbooks.OpenFromStream(st)
        _workbook2 = Nothing
    End Sub

    Public Sub Close() Implements IDocument.Close
        Dim args As New DocumentCancelEventArgs(DocumentAction.DocumentClose, Me)
        OnDocumentCancelEvent(Me, args)
        If args.Cancel Then
            Exit Sub
        End If

        ' Reached only when no handler cancelled; afterwards FileName and Save have no workbook,
        ' and Open needs WorkbookSet to be assigned again first.
        _workbook = Nothing
        _workbook2 = Nothing
        WorkbookSet = Nothing
        OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.DocumentClosed, Me))

    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    '''     Gets or Sets the WorkbookSet containing this workbook.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WorkbookSet() As SpreadsheetGear.IWorkbookSet
        Get
            Return _workbookSet
        End Get
        Set(ByVal Value As SpreadsheetGear.IWorkbookSet)
            _workbookSet = Value
        End Set
    End Property

    Private Property Workbook2() As IWorkbook
        Get
            ' The wrapper is built lazily and only once per opened workbook; with no workbook open
            ' the getter returns Nothing.
            If _workbook2 Is Nothing AndAlso _workbook IsNot Nothing Then
                _workbook2 = New Workbook(_workbook)
            End If
            Return _workbook2
        End Get
        Set(ByVal Value As IWorkbook)
            _workbook2 = Value
        End Set
    End Property

#End Region

#Region " IDocument Members "

    Public Property Document() As Object Implements Data.IDocument.Document
        Get
            Return Workbook2
        End Get
        Set(ByVal Value As Object)
            ' A value that is not an IWorkbook fails the cast and raises an exception before
            ' anything is stored.
            Workbook2 = CType(Value, IWorkbook)
        End Set
    End Property

    Public Property FileName() As String Implements IDocument.FileName
        Get
            Return _workbook.FullName
        End Get
        Set(ByVal Value As String)
            Try
                ' Renaming and saving happen under one lock, and Finally releases it even when
                ' Save throws.
                _workbookSet.GetLock()
                _workbook.FullName = Value
                _workbook.Save()
            Catch
                Throw
            Finally
                _workbookSet.ReleaseLock()
            End Try
        End Set
    End Property

    Private _product As String

    Public Property Product() As String Implements IDocument.Product
        Get
            Return _product
        End Get
        Set(ByVal Value As String)
            _product = Value
        End Set
    End Property

    Public Sub Save() Implements Data.IDocument.Save
        Dim args As New DocumentCancelEventArgs(DocumentAction.DocumentSave, Me)
        OnDocumentCancelEvent(Me, args)
        If args.Cancel Then
            Exit Sub
        End If

        ' With an empty FullName nothing is written, yet DocumentSaved is still raised below.
        If _workbook.FullName <> "" Then
            Try
                _workbookSet.GetLock()
                _workbook.SaveAs(_workbook.FullName, FileFormat.Excel8)
            Catch
                Throw
            Finally
                _workbookSet.ReleaseLock()
            End Try
        End If
        OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.DocumentSaved, Me))
    End Sub

    Public Sub Save(ByVal fileName As String) Implements IDocument.Save
        Dim args As New DocumentCancelEventArgs(DocumentAction.DocumentSave, Me)
        OnDocumentCancelEvent(Me, args)
        If args.Cancel Then
            Exit Sub
        End If

        Try
            _workbookSet.GetLock()
            _workbook.SaveAs(fileName, FileFormat.Excel8)
        Catch ex As Exception
            Throw
        Finally
            _workbookSet.ReleaseLock()
        End Try
        OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.DocumentSaved, Me))
    End Sub

    Public Sub Save(ByVal outStream As System.IO.Stream) Implements IDocument.Save
        Dim args As New DocumentCancelEventArgs(DocumentAction.DocumentSave, Me)
        OnDocumentCancelEvent(Me, args)
        If args.Cancel Then
            Exit Sub
        End If

        Try
            ' The lock is taken on the workbook's own set; during a culture reopen this is still
            ' the old set, because the save happens before WorkbookSet is replaced.
            _workbook.WorkbookSet.GetLock()
            _workbook.SaveToStream(outStream, FileFormat.Excel8)
        Catch
            Throw
        Finally
            _workbook.WorkbookSet.ReleaseLock()
        End Try
        OnDocumentEvent(Me, New DocumentEventArgs(DocumentAction.DocumentSaved, Me))
    End Sub

    Private _version As String
    Public Property Version() As String Implements Data.IDocument.Version
        Get
            Return _version
        End Get
        Set(ByVal Value As String)
            _version = Value
        End Set
    End Property

    Public Event DocumentEvent As DocumentEventHandler Implements IDocument.DocumentEvent
    Public Event DocumentCancelEvent As DocumentCancelEventHandler Implements IDocument.DocumentCancelEvent

    Public Overridable Sub OnDocumentEvent(ByVal Sender As Object, ByVal e As DocumentEventArgs)
        RaiseEvent DocumentEvent(Sender, e)
    End Sub

    Public Overridable Sub OnDocumentCancelEvent(ByVal Sender As Object, ByVal e As DocumentCancelEventArgs)
        RaiseEvent DocumentCancelEvent(Sender, e)
    End Sub

    Public Property Edition() As String Implements Renvetro.Data.IDocument.Edition
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property Family() As String Implements Renvetro.Data.IDocument.Family
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property Template() As String Implements Renvetro.Data.IDocument.Template
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)
        End Set
    End Property

#End Region

    Public ReadOnly Property CultureName() As String
        Get
            ' Returns Nothing when no set exists, for example after Close.
            If WorkbookSet IsNot Nothing Then
                Dim cultureNameValue As String = Nothing
                Try
                    WorkbookSet.GetLock()
                    ' Any error while reading the culture is swallowed, so the property then
                    ' returns Nothing.
                    cultureNameValue = WorkbookSet.Culture.Name
                Catch
                Finally
                    WorkbookSet.ReleaseLock()
                End Try
                Return cultureNameValue
            End If
            Return Nothing
        End Get
    End Property

    Private Sub _workbook2_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _workbook2.PropertyChanged
        ' Nothing happens when the names match, which also keeps a reopen from triggering another
        ' one once the new set has the requested culture.
        If e.PropertyName = "CultureName" AndAlso CType(sender, IWorkbook).CultureName <> CultureName Then
            ReopenWorkbookWithNewCulture(CType(sender, IWorkbook).CultureName)
        End If
    End Sub

    ''' <summary>
    ''' Example: the set uses en-US and the wrapper changes to de-DE. The workbook is saved to
    ''' memory through the old set, a de-DE set is created, and the stream is rewound so
    ''' OpenFromStream reads from byte zero. Open then replaces the workbook and clears the wrapper.
    ''' Because Save(st) is used, the usual save events fire during this round trip.
    ''' </summary>
    Private Sub ReopenWorkbookWithNewCulture(ByVal newCultureName As String)
        Dim oldWorkbookSet As SpreadsheetGear.IWorkbookSet = WorkbookSet
        Try
            Dim st As New MemoryStream
            Save(st)
            ' An unknown culture name makes GetCultureInfo throw, which lands in the Catch below
            ' with nothing changed.
            Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo(newCultureName)
            If culture IsNot Nothing Then
                WorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet(culture)
                st.Position = 0
                Open(st)
                ' Raised directly rather than through OnDocumentEvent, so overrides of that method
                ' do not see this notification.
                RaiseEvent DocumentEvent(Me, New DocumentEventArgs(DocumentAction.DocumentNeedsReCalc, Me))
            End If
        Catch ex As Exception
            ' If the new set was assigned but the workbook did not move into it, the old set is
            ' restored so WorkbookSet again matches the workbook still in use.
            If _workbook IsNot Nothing AndAlso _workbook.WorkbookSet IsNot WorkbookSet Then
                WorkbookSet = oldWorkbookSet
            End If
        End Try
    End Sub
End Class
