Imports System.IO.IsolatedStorage
Imports System.IO
''' <summary>
''' Writes one session's log to a new GUID-named .log file in isolated storage as tab-separated
''' lines, in the format CdiHelper.GetSession reads back.
''' </summary>
Public Class CdiLogger
    Implements IDisposable
    Private SessionId As Guid
    Private IsoStore As IsolatedStorageFile
    Private FileStream As IsolatedStorageFileStream
    Private Writer As StreamWriter
    ''' <summary>
    ''' Without an activation context (not a manifest-activated application) the assembly-scoped
    ''' user store is used, otherwise the application-scoped one. Writer and reader both call this,
    ''' so they see the same files.
    ''' </summary>
    Friend Shared Function GetIsoStorageFile() As IsolatedStorageFile
        If System.AppDomain.CurrentDomain.ActivationContext Is Nothing Then
            Return IsolatedStorageFile.GetUserStoreForAssembly
        End If
        Return IsolatedStorageFile.GetUserStoreForApplication
    End Function
    Friend Sub New(ByVal Version As String)
        SessionId = Guid.NewGuid
        IsoStore = GetIsoStorageFile()
        ' CreateNew fails if the name already exists, which a fresh GUID makes unlikely.
        FileStream = New IsolatedStorageFileStream(SessionId.ToString & ".log", IO.FileMode.CreateNew, System.IO.FileAccess.Write, IsoStore)
        Writer = New StreamWriter(FileStream)
        ' The header is the version, a tab and the UTC creation time. It stays buffered until the
        ' first AddEntry or Close flushes it.
        Writer.Write(Version)
        Writer.Write(vbTab)
        Writer.Write(DateTime.UtcNow.ToString)
        Writer.WriteLine()
    End Sub
    Public Sub AddEntry(ByVal Action As String, ParamArray Extra As String())
        ' After Close, Writer is Nothing and calls are silently ignored.
        If Writer IsNot Nothing Then
            Writer.Write(DateTime.UtcNow.ToString)
            Writer.Write(vbTab)
            Writer.Write(Action)
            For Each S As String In Extra
                ' Nothing extras are skipped. Every other extra gets its own tab, so GetSession
                ' sees them all joined in Extra.
                If S Is Nothing Then Continue For
                Writer.Write(vbTab)
                ' Line breaks become "/n" and tabs are dropped, so each entry stays on one line
                ' with a fixed field layout: "a CRLF b TAB c" is written as "a/nbc".
                Writer.Write(S.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Replace(vbCr, "/n").Replace(vbTab, String.Empty))
            Next
            Writer.WriteLine()
            Writer.Flush()
        End If

    End Sub
    ''' <summary>
    ''' Logs a final "Close" entry, then releases the writer, the stream and the store. Clearing
    ''' Writer makes a second call return at once.
    ''' </summary>
    Public Sub Close()
        If Writer Is Nothing Then Exit Sub
        AddEntry("Close")
        Writer.Close()
        FileStream.Close()
        IsoStore.Close()
        Writer = Nothing
        FileStream = Nothing
        IsoStore = Nothing
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Disposing goes through Close, so it also writes the "Close" entry.
            Close()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
