Imports System.IO
Imports System.IO.IsolatedStorage

''' <summary>
''' Reads session logs that CdiLogger leaves in isolated storage and uploads them one at a time to
''' the logging web service. Each upload is tagged with the public UserId and ProductId fields, so
''' set them before any send.
''' </summary>
Public Class CdiHelper
    Public UserId As Guid
    Public ProductId As String
    ''' <summary>
    ''' The returned logger has already created its log file and written its header.
    ''' </summary>
    Public Shared Function StartSession(ByVal Version As String) As CdiLogger
        Return New CdiLogger(Version)
    End Function
    ''' <summary>
    ''' Uploads at most 20 sessions per call. It stops at the first False, which means either no
    ''' readable log remains or the service call threw.
    ''' </summary>
    Public Sub SendSessions()
        For i As Integer = 1 To 20
            If Not SendSession() Then
                Exit For
            End If
        Next
    End Sub
    Public Sub KillAllSessions()
        Dim isoStore As IsolatedStorageFile = CdiLogger.GetIsoStorageFile
        Try

            ' Each failed delete is swallowed so that one locked or vanished file doesn't stop the
            ' rest from being removed.
            For Each FilePath As String In isoStore.GetFileNames("*.log")
                Try
                    isoStore.DeleteFile(FilePath)
                Catch

                End Try
            Next

        Finally
            isoStore.Close()
        End Try


    End Sub
    Public Function SendSession() As Boolean
        Dim Session As Server_Cdi.CdiSession
        ' GetSession has already deleted the log file by the time it returns, so from here on the
        ' session exists only in memory.
        Session = GetSession()
        If Session IsNot Nothing Then
            'Send It
            Dim s As New Server_Cdi.Services
            Try
                s.LogSession(UserId, ProductId, Session)
            Catch Ex As Exception
                ' Any exception from the call becomes False, which ends the SendSessions loop.
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first .log file that parses as a session. Every file it opens is deleted,
    ''' whether it parsed or not.
    ''' </summary>
    Private Shared Function GetSession() As Server_Cdi.CdiSession
        Dim isoStore As IsolatedStorageFile = CdiLogger.GetIsoStorageFile
        Try
            For Each FilePath As String In isoStore.GetFileNames("*.log")

                Try
                    Using IsoFile As New IsolatedStorageFileStream(FilePath, FileMode.Open, FileAccess.Read, isoStore)
                        Try
                            Using Reader As New StreamReader(IsoFile)
                                Dim Session As New Server_Cdi.CdiSession
                                Dim SplitLine() As String
                                ' The header is the version and the creation time separated by a
                                ' tab. A header with fewer than two fields throws, and so does an
                                ' empty file, where ReadLine gives Nothing; both end in the empty
                                ' Catch below.
                                SplitLine = Reader.ReadLine.Split(vbTab)
                                Session.Version = SplitLine(0)
                                Session.DateCreated = DateTime.Parse(SplitLine(1))
                                ' The session id comes from the file name, which CdiLogger makes a
                                ' GUID; any other .log name throws FormatException here.
                                Session.SessionId = New Guid(IO.Path.GetFileNameWithoutExtension(FilePath))
                                'Read the entries
                                Dim Entries As New List(Of Server_Cdi.CdiEntry)
                                While Not Reader.EndOfStream
                                    Dim Entry As New Server_Cdi.CdiEntry
                                    ' Limiting the split to three parts keeps later tabs inside
                                    ' Extra: "t<tab>Click<tab>x<tab>y" gives Action "Click" and
                                    ' Extra "x<tab>y".
                                    SplitLine = Reader.ReadLine.Split(vbTab.ToCharArray(), 3)
                                    Entry.EntryDate = DateTime.Parse(SplitLine(0))
                                    Entry.Action = SplitLine(1)
                                    If SplitLine.Length > 2 Then Entry.Extra = SplitLine(2)
                                    Entries.Add(Entry)
                                End While
                                Session.Entries = Entries.ToArray
                                Return Session
                            End Using
                        Catch Ex As Exception
                        Finally
                            ' Runs whether parsing succeeded or threw, so unreadable logs are
                            ' discarded rather than retried. The reader's Using has already closed
                            ' the stream at this point. If the delete itself throws, the pending
                            ' Return is abandoned and the IsolatedStorageException catch moves on
                            ' to the next file.
                            isoStore.DeleteFile(FilePath)
                        End Try
                    End Using
                Catch Ex As IOException
                Catch Ex As IsolatedStorageException
                End Try

            Next
        Finally
            isoStore.Close()
        End Try
        ' Reached when no .log file exists or none could be read.
        Return Nothing

    End Function
End Class
