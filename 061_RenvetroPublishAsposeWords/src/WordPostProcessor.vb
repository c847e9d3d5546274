''' <summary>
''' Post-processes a saved Word file by driving a Word instance through late-bound COM calls. Go
''' runs the steps in a fixed order: start Word, open the file, update one field, auto-format tables
''' inside bookmarks listed in the provider's MapTableBookmarksToTableStyles, mark linked pictures
''' to be saved in the document, save, close and quit. Each step catches its own exceptions, so a
''' failing step does not stop the ones after it. Only a failure to start Word or to open the file
''' skips the document steps. _wordApp and _wordDoc are shared state that these steps set and clear.
''' </summary>
Public Class WordPostProcessor
    Private _fileName As String
    Private _wordApp As Object
    Private _wordDoc As Object
    Private _asposePublishProvider As AsposePublishProvider

    Sub New(fileName As String, asposePublishProvider As AsposePublishProvider)
        _fileName = fileName
        _asposePublishProvider = asposePublishProvider
    End Sub

    ''' <summary>
    ''' Fields are matched by the string form of Type against "67", and matching fields get
    ''' SavePictureWithDocument set. An exception on any field ends the loop and leaves the later
    ''' fields unchanged.
    ''' </summary>
    Private Sub CommandDocToIncludeImages()

        Try
            'Linked images do not get included if the document is
            'opened in Compatibility Mode
            For Each objField As Object In _wordDoc.Fields

                If objField.Type.ToString = "67" Then
                    'WdFieldType

                    objField.LinkFormat.SavePictureWithDocument = True

                End If
            Next
        Catch aEx As Exception
            'Continue

        End Try

    End Sub

    Public Sub Go()
        ' If Word cannot be created, nothing else runs; once it exists, Quit is attempted even
        ' when opening the document failed.
        If InitWordApplication() Then
            If OpenWordDocument() Then
                'Update any fields
                GenerateTOC()
                ApplyTableStyles()
                CommandDocToIncludeImages()
                ' SaveWordDocument clears _wordDoc in its Finally block, so the following
                ' CloseWordDocument finds Nothing and skips Close, leaving the document to be
                ' closed by Quit.
                SaveWordDocument()
                CloseWordDocument()
            End If
            CloseWordApplication()
        End If
    End Sub

    Private Sub GenerateTOC()
        'Update any fields
        Try
            ' Sections are visited in order, and the first section whose first field has type 13
            ' gets that field updated; Exit For stops after one update. COM collections are
            ' 1-based, hence Item(1). Any error silently ends the search.
            For Each objSection As Object In _wordDoc.Sections

                If objSection.Range.fields.Count > 0 Then
                    If objSection.Range.fields.Item(1).Type = 13 Then
                        objSection.Range.fields.Item(1).Update()
                        Exit For
                    End If

                End If

            Next

        Catch
            'Silent exit
        End Try

    End Sub

    Private Sub ApplyTableStyles()
        Try
            If _asposePublishProvider IsNot Nothing Then
                With _asposePublishProvider
                    ' For each bookmark whose name is a key in the provider's map and whose range
                    ' holds a table, only the first table is auto-formatted. Each known style name
                    ' maps to a fixed AutoFormat number, and Nothing or any other name leaves the
                    ' table unchanged. An exception ends the loop for all remaining bookmarks.
                    For Each aBookmark In _wordDoc.Bookmarks
                        If .MapTableBookmarksToTableStyles.ContainsKey(aBookmark.Name) _
                            AndAlso aBookmark.Range.Tables.Count > 0 Then

                            Dim aStyle = .MapTableBookmarksToTableStyles(aBookmark.Name)
                            If aStyle IsNot Nothing Then
                                Select Case aStyle
                                    Case "PublishTableDefaultStyle.Normal"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=0)

                                    Case "PublishTableDefaultStyle.Simple1"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=1)

                                    Case "PublishTableDefaultStyle.Colorful2"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=9)

                                    Case "PublishTableDefaultStyle.List6"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=29)

                                    Case "PublishTableDefaultStyle.Columns5"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=15)

                                    Case "PublishTableDefaultStyle.Classic1"
                                        aBookmark.Range.Tables.Item(1).AutoFormat([Format]:=4)

                                End Select
                            End If
                        End If

                    Next

                End With

            End If
        Catch aEx As Exception
            'Suppress
            'Applying the table styles is not supported in older versions of MS Word.
        End Try

    End Sub

    ''' <summary>
    ''' Gives the same result as calling New with the same arguments.
    ''' </summary>
    Shared Function CreateWordPostProcessor(fileName As String, asposePublishProvider As AsposePublishProvider) As WordPostProcessor
        Dim aWPP As New WordPostProcessor(fileName, asposePublishProvider)
        Return aWPP
    End Function

    Private Function InitWordApplication() As Boolean

        _wordApp = Nothing
        Try
            ' CreateObject creates a Word instance through COM; any failure leaves _wordApp as
            ' Nothing, so the function returns False.
            _wordApp = CreateObject("Word.Application")
        Catch ex As Exception
        End Try
        Return _wordApp IsNot Nothing

    End Function

    Private Sub CloseWordApplication()
        If _wordApp IsNot Nothing Then
            Try
                ' _wordApp is cleared only when Quit succeeds.
                _wordApp.Quit()
                _wordApp = Nothing
            Catch ex As Exception
                'Suppress
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Open a Microsoft Word DOC file. 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function OpenWordDocument() As Boolean
        Try

            ' Opens by path in the instance from InitWordApplication; an exception returns False,
            ' which makes Go skip all document steps.
            _wordDoc = _wordApp.Documents.Open(_fileName)
            Return _wordDoc IsNot Nothing

        Catch
            Return False

        End Try
    End Function

    Private Sub SaveWordDocument()
        If _wordDoc IsNot Nothing Then
            Try
                _wordDoc.Save()
            Catch ex As Exception
                'Suppress
            Finally
                ' Cleared whether or not Save succeeded.
                _wordDoc = Nothing
            End Try
        End If
    End Sub

    Private Sub CloseWordDocument()
        If _wordDoc IsNot Nothing Then
            Try
                _wordDoc.Close()
            Catch ex As Exception
                'Suppress
            End Try
        End If
    End Sub

    Public ReadOnly Property WordApplication As Object
        Get
            Return _wordApp
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing once Go has saved, because SaveWordDocument clears the field.
    ''' </summary>
    Public ReadOnly Property WordDocument As Object
        Get
            Return _wordDoc
        End Get
    End Property

    Public Property AsposePublishProvider As Renvetro.Publish.AsposeWords.AsposePublishProvider
        Get
            Return _asposePublishProvider
        End Get
        Set(value As Renvetro.Publish.AsposeWords.AsposePublishProvider)
            _asposePublishProvider = value
        End Set
    End Property

End Class
