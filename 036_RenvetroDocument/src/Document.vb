' Coordinates creating, opening, saving and closing one current document, and raises events around
' each stage so handlers can read or change the load arguments. Each document instance comes from
' the GetDocumentPointer delegate, keyed by file extension (empty for a new document). It then
' goes through a soft start or soft open, expert model and outline setup, and a finishing step
' before it becomes CurrentDocument. While the current file has a known writable path, a read
' stream that allows only shared reading is held on it, so other programs cannot write to it;
' saving releases this stream first and takes it again afterwards.
Imports System.ComponentModel
Imports System.IO
Imports Renvetro.Data

Public Class DocumentContext
  Public Event BeforeCreate(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
  Public Event OnCreate(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
  Public Event AfterCreate(ByVal sender As Object, ByVal e As EventArgs)
  Public Event BeforeOpen(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
  Public Event OnOpen(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
  Public Event AfterOpen(ByVal sender As Object, ByVal e As EventArgs)
  Public Event OnDocumentInitialize(ByVal sender As Object, ByVal e As DocumentEventArgs)
  Public Event OpenFailed(ByVal sender As Object, ByVal e As EventArgs)
  Public Event CurrentDocumentChanged(ByVal sender As Object, ByVal e As EventArgs)
  Public Event OnClose(ByVal sender As Object, ByVal e As EventArgs)
  Public Event BeforeSave(ByVal sender As Object, ByVal e As DocumentLoadEventArgs)
  Public Event AfterSave(ByVal sender As Object, ByVal e As EventArgs)
  Public Event FilenameChanged(ByVal sender As Object, ByVal e As EventArgs)
  Public Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)

  ''' <summary>
  ''' Declared WithEvents so the document's OnClose and UpdateProgress events reach the handlers at
  ''' the end of this class; assigning a new value moves those handlers to the new document.
  ''' </summary>
  Private WithEvents _CurrentDocument As IDocument

  ''' <summary>
  ''' Holds the path only while that file is locked by LockStream; it is empty for new documents,
  ''' for ".temp" opens and for files that could not be locked.
  ''' </summary>
  Private _Filename As String
  Public ReadOnly Property Filename() As String
    Get
      Return _Filename
    End Get
  End Property

  Public Property CurrentDocument() As IDocument
    Get
      Return _CurrentDocument
    End Get
    Set(ByVal value As IDocument)
      ' The old document's events are unhooked here, because _CurrentDocument is declared
      ' WithEvents.
      _CurrentDocument = value
      RaiseEvent CurrentDocumentChanged(Me, System.EventArgs.Empty)
    End Set
  End Property

  ''' <summary>
  ''' Called with a file extension, or an empty string for a new document. OpenDocumentFrom treats a
  ''' Nothing result as an unknown extension; CreateDocument does not check for Nothing.
  ''' </summary>
  Public GetDocumentPointer As GetDocumentDelegate
  ''' <summary>
  ''' Opened with FileShare.Read, so other processes can still read the file but any attempt to open
  ''' it for writing fails until UnlockFile runs.
  ''' </summary>
  Private LockStream As Stream
  Private Sub InitDocument(ByVal Document As IDocument)
    ' Handlers run before the outlines are built, so anything they set on the document is visible
    ' to InitializeOutlines.
    RaiseEvent OnDocumentInitialize(Me, New DocumentEventArgs(Document))
    Document.ContentModel.InitializeOutlines()
  End Sub

  Public Function CreateDocument(ByVal Filename As String) As Boolean

    ' The Filename argument is never stored: it reaches only SoftStartNew and the event args, and
    ' _Filename is cleared below, so the first save must go through SaveAs.
    Dim NewDocument As IDocument = GetDocumentPointer(String.Empty)
    Dim EventDocs As New DocumentLoadEventArgs(NewDocument, Filename, "New")
    RaiseEvent BeforeCreate(Me, EventDocs)

    'Perform the create routine, when notified, the "soft-fail"
    '"hard-success" paradigm will be pulled back in the next
    '"background thread"
    NewDocument.SoftStartNew(Filename)
    'Must initialize expert model to read legacy version 2x documents
    NewDocument.ContentModel.InitializeExpertModel()
    'Initialize document and view
    InitDocument(NewDocument)
    RaiseEvent OnCreate(Me, EventDocs)
    'Pick up device level errors.
    'Pull back the "soft-success" paradigm
    NewDocument.FinishSoftStartNew()
    UnlockFile()
    _Filename = String.Empty
    RaiseEvent FilenameChanged(Me, System.EventArgs.Empty)

    ' Setting the property (rather than the field) raises CurrentDocumentChanged before
    ' AfterCreate.
    CurrentDocument = NewDocument
    RaiseEvent AfterCreate(Me, System.EventArgs.Empty)
    ' Cleared after AfterCreate so that changes made by its handlers do not leave a new document
    ' marked as modified.
    CurrentDocument.IsDirty = False
    Return True
  End Function

  ''' <summary>
  ''' Filename is ByRef. On success the caller gets back either an empty string (".temp" files) or
  ''' EventDocs.Filename, which BeforeOpen or OnOpen handlers may have replaced. Every failure path
  ''' raises OpenFailed and returns False before CurrentDocument changes.
  ''' </summary>
  Public Function OpenDocumentFrom(ByRef Filename As String, ByVal Context As Object) As Boolean
    If Not My.Computer.FileSystem.FileExists(Filename) Then
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      MessageBox.Show("File not found.", "Cannot open file", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End If
    Dim ext As String = System.IO.Path.GetExtension(Filename)
    Dim NewDocument As IDocument = GetDocumentPointer(ext)
    If NewDocument Is Nothing Then
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      MessageBox.Show("File extension not recognized", "Cannot open file", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End If

    Dim EventDocs As New DocumentLoadEventArgs(NewDocument, Filename, Context)

    ' Case-insensitive match against the locked path. When no file is locked, Me.Filename is
    ' empty, so this check never blocks the open.
    If String.Compare(Filename, Me.Filename, True) = 0 Then
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      MessageBox.Show("The file you are trying to open is already open in the application.", "Cannot open file", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End If

    If Not IsFileReadable(Filename) Then
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      MessageBox.Show("You do not have permissions to read this file. Please contact your system administrator for more information about how to access this file.", "Cannot open file", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Return False
    End If

    'Perform the open routine, when notified, the "soft-fail"
    '"hard-success" paradigm will be pulled back in the next
    '"background thread"
    Try
      ' Only DocumentOpeningError is caught; any other exception from SoftOpen propagates to the
      ' caller after nothing has been raised except nothing, since BeforeOpen has not run yet.
      NewDocument.SoftOpen(Filename, False)
    Catch ex As DocumentOpeningError
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      If ex.IsLegacy Then
        If MessageBox.Show("This type of file cannot be opened immediately, continue to the web and find out more about how to open this file.", "Open File", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.OK Then
          Diagnostics.Process.Start("http://support.example/AppFeatures/OpenEdition.aspx?Legacy=1")
        End If
      Else
        MessageBox.Show("An unknown error occurred while trying to open this file.", "Open File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
      Return False
    End Try

    'Must initialize expert model to read legacy version 2x documents
    NewDocument.ContentModel.InitializeExpertModel()
    'Read application xml from the soft-success open file
    RaiseEvent BeforeOpen(Me, EventDocs)
    'Ensure file is good, before initializing the form with
    'previous' (now orphan) old document and perhaps damaged.
    If EventDocs.Document Is Nothing Then
      RaiseEvent OpenFailed(Me, System.EventArgs.Empty)
      Return False
    End If
    'Initialize document and view
    InitDocument(NewDocument)
    RaiseEvent OnOpen(Me, EventDocs)
    'Pick up device level errors
    'Pull back the "soft-success" paradigm
    NewDocument.FinishSoftOpen(Filename, EventDocs.DelayedInstructions)

    ' A ".temp" file is deleted once it has been read and its name is dropped, so OpenDocument
    ' will neither lock it nor report it as the current filename.
    If ext = ".temp" Then
      My.Computer.FileSystem.DeleteFile(Filename)
      Filename = String.Empty
    Else
      Filename = EventDocs.Filename
    End If

    CurrentDocument = EventDocs.Document
    CurrentDocument.IsDirty = False
    RaiseEvent AfterOpen(Me, System.EventArgs.Empty)
    Return True
  End Function

  Public Function OpenDocument(ByVal Filename As String, ByVal Context As Object) As Boolean
    If OpenDocumentFrom(Filename, Context) Then
      ' The previous file's lock is released only after the new document has loaded. If the new
      ' path is empty, not writable or cannot be locked, the document stays open with no filename,
      ' and FilenameChanged is not raised.
      UnlockFile()
      _Filename = String.Empty
      If Not String.IsNullOrEmpty(Filename) AndAlso IsFileWriteable(Filename) AndAlso LockFile(Filename) Then
        _Filename = Filename
        RaiseEvent FilenameChanged(Me, EventArgs.Empty)
      End If
      Return True
    End If
    Return False
  End Function

  Private Shared Function IsFileReadable(ByVal Filename As String) As Boolean
    Try
      ' Opening and closing a read stream tests read access. Only access and IO errors count as
      ' unreadable; other exceptions propagate.
      File.OpenRead(Filename).Close()
      Return True
    Catch ex As UnauthorizedAccessException
      Return False
    Catch ex As System.IO.IOException
      Return False
    End Try
  End Function

  Private Shared Function IsFileWriteable(ByVal Filename As String) As Boolean
    Try
      ' File.OpenWrite creates the file when it does not exist, so this test can leave an empty
      ' file at a new path.
      File.OpenWrite(Filename).Close()
      Return True
    Catch ex As UnauthorizedAccessException
      Return False
    Catch ex As System.IO.IOException
      Return False
    End Try
  End Function

  Private Shared Function IsFileLocked(ByVal Filename As String) As Boolean
    If Not My.Computer.FileSystem.FileExists(Filename) Then
      Return False
    End If

    Try
      ' Asking for write access while letting others read fails with IOException when another
      ' process holds the file open in a conflicting mode. A missing file counts as unlocked.
      Dim Stream As FileStream = File.Open(Filename, FileMode.Open, FileAccess.Write, FileShare.Read)
      Stream.Close()
      Stream.Dispose()
      Stream = Nothing
      Return False
    Catch ex As IOException
      Return True
    End Try

  End Function

  Private Function LockFile(ByVal Filename As String) As Boolean
    ' Any lock already held is dropped first, so at most one file is locked at a time. On failure
    ' LockStream is left Nothing, and the caller sees False.
    UnlockFile()
    Try
      LockStream = File.Open(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)

      Return True
    Catch ex As IOException
      LockStream = Nothing
      Return False
    Catch ex As UnauthorizedAccessException
      LockStream = Nothing
      Return False
    End Try
  End Function

  Private Sub UnlockFile()
    If LockStream IsNot Nothing Then
      LockStream.Close()
      LockStream.Dispose()
      LockStream = Nothing
    End If
  End Sub

  Public Function Save() As Boolean
    ' A document that was never saved or opened with a lock has no path, so Save throws instead of
    ' prompting; use SaveAs for those.
    If String.IsNullOrEmpty(_Filename) Then
      Throw New ApplicationException("Path unknown, document has not been saved before.")
    End If
    RaiseEvent BeforeSave(Me, New DocumentLoadEventArgs(CurrentDocument, _Filename))
    Try
      ' Our own lock denies write sharing, so it must be released first; otherwise the writable
      ' and locked checks below would fail on our own stream.
      UnlockFile()
      If Not IsFileWriteable(_Filename) Then
        MessageBox.Show("You do not have permissions to write to this file. Please contact your system administrator for more information.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
      End If

      If IsFileLocked(_Filename) Then
        MessageBox.Show("The file you are trying to save is currently locked by another application.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
      End If

      Try
        CurrentDocument.Save(_Filename)
        LockFile(_Filename)
        CurrentDocument.IsDirty = False
      Catch ex As Exception
        MessageBox.Show("An unknown error occurred while trying to save the file.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End Try

      Return True
    Finally
      ' Runs on every exit, including the early returns, so the lock is retaken on _Filename even
      ' when the save failed.
      If LockStream Is Nothing Then
        LockFile(_Filename)
      End If
      RaiseEvent AfterSave(Me, System.EventArgs.Empty)
    End Try
  End Function

  Public Function SaveAs(ByVal Filename As String) As Boolean
    ' Save works on _Filename, so the new path is swapped in for the call. On failure the old path
    ' is restored and the lock moved back from the new file, which Save's Finally may have locked.
    Dim oldFilename As String = _Filename
    _Filename = Filename
    If Not Save() Then
      _Filename = oldFilename
      If String.IsNullOrEmpty(oldFilename) Then
        UnlockFile()
      Else
        LockFile(oldFilename)
      End If
      Return False
    Else
      RaiseEvent FilenameChanged(Me, System.EventArgs.Empty)
      Return True
    End If
  End Function

  Public Function SaveTo(ByVal Filename As String) As Boolean
    ' Writes a copy to another path without touching _Filename or the lock. The dirty flag is
    ' restored in Finally so a copy does not mark the document as saved.
    Dim IsDirty As Boolean = CurrentDocument.IsDirty
    RaiseEvent BeforeSave(Me, New DocumentLoadEventArgs(CurrentDocument, Filename))
    Try
      If Not IsFileWriteable(Filename) Then
        MessageBox.Show("You do not have permissions to write to this file. Please contact your system administrator for more information.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
      End If

      If IsFileLocked(Filename) Then
        MessageBox.Show("The file you are trying to save is currently locked by another application.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return False
      End If

      Try
        CurrentDocument.Save(Filename)
      Catch ex As Exception
        MessageBox.Show("An unknown error occurred while trying to save the file.", "Cannot save file", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
      End Try

      Return True
    Finally
      RaiseEvent AfterSave(Me, System.EventArgs.Empty)
      CurrentDocument.IsDirty = IsDirty
    End Try
  End Function

  ''' <summary>
  ''' Handlers of this class's OnClose still see the closing document through CurrentDocument. The
  ''' field is then cleared directly, so CurrentDocumentChanged is not raised on close.
  ''' </summary>
  Private Sub CurrentDocument_OnClose(ByVal sender As Object, ByVal e As EventArgs) Handles _CurrentDocument.OnClose

    ' Allow 'Document Closing' before the nukes are launched.
    RaiseEvent OnClose(Me, System.EventArgs.Empty)
    _CurrentDocument = Nothing
    UnlockFile()
    _Filename = String.Empty
    RaiseEvent FilenameChanged(Me, EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Progress from the current document is passed on unchanged, with this context as sender.
  ''' </summary>
  Private Sub _CurrentDocument_UpdateProgress(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles _CurrentDocument.UpdateProgress
    RaiseEvent ProgressChanged(Me, e)
  End Sub

End Class

Public Class DocumentLoadEventArgs
  Inherits DocumentEventArgs

  ''' <summary>
  ''' A public field that handlers may rewrite; OpenDocumentFrom returns its final value as the
  ''' filename.
  ''' </summary>
  Public Filename As String
  ''' <summary>
  ''' Whatever the caller of OpenDocumentFrom passed, or the string "New" for documents from
  ''' CreateDocument.
  ''' </summary>
  Public Context As Object

  Public Sub New(ByVal Document As IDocument, ByVal Filename As String)
    MyBase.New(Document)
    Me.Filename = Filename
  End Sub
  Public Sub New(ByVal Document As IDocument, ByVal Filename As String, ByVal Context As Object)
    Me.New(Document, Filename)
    Me.Context = Context
  End Sub
End Class

Public Class DocumentEventArgs
  Inherits EventArgs

  ''' <summary>
  ''' Created empty for every instance. Handlers append to it during opening, and the list is then
  ''' passed to FinishSoftOpen.
  ''' </summary>
  Public DelayedInstructions As New List(Of IDelayedInstruction)
  Public Document As IDocument
  Public Sub New(ByVal Document As IDocument)
    Me.Document = Document
  End Sub
End Class

''' <summary>
''' Stores Edition, Family, Product, Template and Version as plain strings for IDocumentInfo.
''' </summary>
Public Class DocumentInfo
  Implements IDocumentInfo

#Region "IDocumentInfo Members"

  Public Property Document() As Object Implements Data.IDocumentInfo.Document

    Get

    End Get
    Set(ByVal value As Object)

    End Set
  End Property

  Private _Edition As String
  Public Property Edition() As String Implements Data.IDocumentInfo.Edition
    Get
      Return _Edition
    End Get
    Set(ByVal value As String)
      _Edition = value
    End Set
  End Property

  Private _Family As String
  Public Property Family() As String Implements Data.IDocumentInfo.Family
    Get
      Return _Family
    End Get
    Set(ByVal value As String)
      _Family = value
    End Set
  End Property

  Public Property FileName() As String Implements Data.IDocumentInfo.FileName
    Get

    End Get
    Set(ByVal value As String)

    End Set
  End Property


  Private _Product As String
  Public Property Product() As String Implements Data.IDocumentInfo.Product
    Get
      Return _Product
    End Get
    Set(ByVal value As String)
      _Product = value
    End Set
  End Property

  Private _Template As String
  Public Property Template() As String Implements Data.IDocumentInfo.Template
    Get
      Return _Template
    End Get
    Set(ByVal value As String)
      _Template = value
    End Set
  End Property

  Private _Version As String
  Public Property Version() As String Implements Data.IDocumentInfo.Version
    Get
      Return _Version
    End Get
    Set(ByVal value As String)
      _Version = value
    End Set
  End Property

#End Region
End Class
