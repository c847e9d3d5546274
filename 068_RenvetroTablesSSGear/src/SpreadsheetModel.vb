' Wraps a SpreadsheetGear workbook set behind ISpreadsheetModel. It keeps a workbook collection
' and a current workbook, and rebuilds both whenever the set is assigned. When the model is built
' from an XLSDocument, each change of current workbook is pushed into that document. After the
' document loads, the model takes the document's new workbook set and raises AfterWorkbookLoad.
' Events from the current workbook (dirty ranges, progress and property changes) are raised again
' from the model, so listeners only need to subscribe here.
Imports System.ComponentModel
Imports Renvetro.Tables
Imports Renvetro.Tables.SheetClasses
Imports Renvetro.Data
Imports Renvetro.Views
Imports SpreadsheetGear


Public Class SpreadsheetModel
    Implements ISpreadsheetModel
    Implements IDisposable

#Region "Members"

    Event Refresh(ByVal sender As Object, ByVal e As EventArgs) Implements ISpreadsheetModel.Refresh

    Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements Renvetro.Tables.ISpreadsheetModel.PropertyChanged
    Event AfterWorkbookLoad(ByVal sender As Object, ByVal e As EventArgs) Implements ISpreadsheetModel.AfterWorkbookLoad
    Event ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements ISpreadsheetModel.ProgressChanged
    Event MakeDirty(ByVal sender As Object, ByVal rangeId As String) Implements ISpreadsheetModel.MakeDirty

    Private _workbookSet As SpreadsheetGear.IWorkbookSet

    Private _workbooks As WorkbookCollection
    Private WithEvents _currentWorkbook As IWorkbook
    Private WithEvents _xlsDocument As XLSDocument
#End Region

    Public Sub New()
        WorkbookSet = SpreadsheetGear.Factory.GetWorkbookSet

    End Sub
    Public Sub New(ByVal document As XLSDocument)
        _xlsDocument = document
        ' The document is stored before the set is assigned, because the set's setter makes a
        ' workbook current and that setter writes it into the document.
        Me.WorkbookSet = document.WorkbookSet
    End Sub
    Public Property WorkbookSet As SpreadsheetGear.IWorkbookSet

        Get
            Return _workbookSet
        End Get
        Set(ByVal value As SpreadsheetGear.IWorkbookSet)
            _workbookSet = value
            ' A fresh wrapper is built around the new set's workbooks, so Workbooks never points
            ' at a previous set.
            Workbooks = New WorkbookCollection(_workbookSet.Workbooks)
            ' Assigning a set always makes its first workbook current, so the set is expected to
            ' hold at least one workbook when assigned.
            CurrentWorkbook = Workbooks(0)

        End Set
    End Property


    Public Sub OpenWorkbook(ByVal id As String, ByVal fileName As String) Implements ISpreadsheetModel.OpenWorkbook
        Try

            ' Opening the file in the workbook set adds it to Workbooks, which wraps the set and
            ' does not support Add. Any exception from opening is passed on, so the caller learns
            ' that the workbook was not added.
            Me.WorkbookSet.Workbooks.Open(fileName)

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Property Workbooks As IWorkbookCollection Implements ISpreadsheetModel.Workbooks
        Get
            Return _workbooks

        End Get
        Set(ByVal value As IWorkbookCollection)
            _workbooks = value
        End Set
    End Property

    Public Property CurrentWorkbook As IWorkbook Implements ISpreadsheetModel.CurrentWorkbook
        Get
            Return _currentWorkbook
        End Get
        Set(ByVal value As IWorkbook)
            _currentWorkbook = value
            ' The document is present only when the model was built from one; otherwise the
            ' current workbook is just kept here.
            If _xlsDocument IsNot Nothing Then
                _xlsDocument.Document = value
            End If
        End Set
    End Property


    Public ReadOnly Property InternalImplementationObject() As Object Implements Renvetro.Tables.ISpreadsheetModel.InternalImplementationObject
        Get
            ' Callers that need the underlying SpreadsheetGear objects get the workbook set itself
            ' through this untyped property.
            Return Me.WorkbookSet
        End Get
    End Property

    Public Sub OnRefresh(ByVal sender As Object, ByRef e As EventArgs) Implements Renvetro.Tables.ISpreadsheetModel.OnRefresh
        RaiseEvent Refresh(sender, e)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' RefreshEvent is the backing delegate of the Refresh event and is Nothing when no
                ' handler is attached. Removing each entry of its invocation list leaves Refresh
                ' with no subscribers.
                If RefreshEvent IsNot Nothing Then
                    For Each d As [Delegate] In RefreshEvent.GetInvocationList
                        RemoveHandler Refresh, CType(d, EventHandler)
                    Next
                End If
            End If
        End If

        ' The flag is set even when disposing is false, so any later call does nothing.
        Me.disposedValue = True
    End Sub

    Protected Sub OnPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(info))
    End Sub

    Protected Sub OnPropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Handlers on a WithEvents field follow reassignment, so after CurrentWorkbook changes, only
    ''' the new workbook's events reach these handlers.
    ''' </summary>
    Private Sub _currentWorkbook_MakeDirty(ByVal sender As Object, ByVal rangeID As String) Handles _currentWorkbook.MakeDirty
        RaiseEvent MakeDirty(sender, rangeID)
    End Sub

    Private Sub _currentWorkbook_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _currentWorkbook.ProgressChanged
        OnProgressChanged(sender, e)
    End Sub

    Private Sub _currentWorkbook_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles _currentWorkbook.PropertyChanged
        OnPropertyChanged(sender, e)

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

    Private Sub _xlsDocument_DocumentEvent(ByVal Sender As Object, ByVal e As Renvetro.Data.DocumentEventArgs) Handles _xlsDocument.DocumentEvent
        If e.Action = DocumentAction.AfterLoad Then
            ' Assigning the set rebuilds Workbooks and the current workbook before
            ' AfterWorkbookLoad is raised, so listeners already see the loaded workbook.
            Me.WorkbookSet = (CType(e.Document, XLSDocument)).WorkbookSet
            RaiseEvent AfterWorkbookLoad(Me, New EventArgs)
        End If

    End Sub


    Public Sub OnProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Implements Renvetro.Tables.ISpreadsheetModel.OnProgressChanged
        ' Exceptions from ProgressChanged handlers are swallowed, so a failing listener cannot
        ' interrupt the work that is reporting progress.
        Try
            RaiseEvent ProgressChanged(sender, e)
        Catch ex As Exception

        End Try

    End Sub
#End Region


End Class
