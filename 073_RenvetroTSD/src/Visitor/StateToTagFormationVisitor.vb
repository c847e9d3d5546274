' Groups a flat stream of document states into tags. Content states build a ContentTag. An
' open-tag or start-close-tag state starts a new HTMLTag, attribute and tag-name states add to it,
' and a close or end-close state adds the last state and appends the tag to the collection. A tag
' name of table, tr, td, ol, ul, li or img replaces the pending HTMLTag with a more specific tag
' carrying the states gathered so far. The tag in progress lives in _currentTag between visits, so
' states must arrive in document order.
Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity.DocTagEntity
Imports Renvetro.TSD.Entity.DocTagEntity.ListTagEntity
Imports Renvetro.TSD.Entity.DocStateEntity
Namespace Visitor
    Public Class StateToTagFormationVisitor
        Implements IDocStateVisitor
        Private _docTagCollection As DocTagCollection
        Private _currentTag As DocTag
        Public Sub New()
            _docTagCollection = New DocTagCollection
        End Sub
        ''' <summary>
        ''' Read this only after the last state has been visited. The tag still being built is
        ''' appended here and then cleared, so it is appended only once.
        ''' </summary>
        Public ReadOnly Property DocTags() As DocTagCollection
            Get
                If _currentTag IsNot Nothing Then
                    _docTagCollection.Add(_currentTag)
                    _currentTag = Nothing
                End If
                Return _docTagCollection
            End Get
        End Property

        Private Sub InitHTMLTagState(ByVal startDocState As IDocState)
            ' Text before a tag is its own tag, so a pending ContentTag is appended before the new
            ' tag starts.
            If TypeOf _currentTag Is ContentTag Then
                _docTagCollection.Add(_currentTag)
                _currentTag = Nothing
            End If
            _currentTag = New HTMLTag
            _currentTag.Add(startDocState)
        End Sub

        Private Sub AddHTMLTagState(ByVal docState As IDocState)
            ' An attribute or tag-name state with no opener before it still gets a tag to go into.
            If _currentTag Is Nothing Then
                _currentTag = New HTMLTag
            End If
            _currentTag.Add(docState)
        End Sub

        Private Sub FinalizeHTMLTag(ByVal lastDocState As IDocState)
            ' A closing state with nothing pending becomes an HTMLTag holding just that state.
            If _currentTag Is Nothing Then
                _currentTag = New HTMLTag
            End If
            _currentTag.Add(lastDocState)
            _docTagCollection.Add(_currentTag)
            _currentTag = Nothing
        End Sub

        Private Sub AddContentState(ByVal docState As IDocState)
            ' A new ContentTag starts only when nothing is pending; content that arrives while an
            ' HTMLTag is open is added to that tag.
            If _currentTag Is Nothing Then
                _currentTag = New ContentTag
            End If
            _currentTag.Add(docState)
        End Sub

        Function visitAttributeState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitAttributeState
            AddHTMLTagState(docState)
        End Function

        Function visitCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitCloseTagState
            FinalizeHTMLTag(docState)
        End Function

        Function visitContentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitContentState
            AddContentState(docState)
        End Function

        Function visitEndCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitEndCloseTagState
            FinalizeHTMLTag(docState)
        End Function

        Function visitOpenTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitOpenTagState
            InitHTMLTagState(docState)
        End Function

        Function visitStartCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartCloseTagState
            InitHTMLTagState(docState)
        End Function

        ''' <summary>
        ''' The start-document state belongs to no tag and is not recorded.
        ''' </summary>
        Function visitStartDocumentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartDocumentState
        End Function

        Function visitTagNameState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitTagNameState
            AddHTMLTagState(docState)
            Dim specificTag As DocTag = Nothing
            If TypeOf docState Is TagNameState Then
                ' The name is trimmed and lowercased, so " TD " matches; names outside the list
                ' keep the plain HTMLTag.
                Select Case docState.MatchContent.Trim.ToLower
                    Case "table"
                        specificTag = New TableTag
                    ' Rows and cells map to TableTag as well as tables.
                    Case "tr"
                        specificTag = New TableTag
                    Case "td"
                        specificTag = New TableTag
                    Case "ol"
                        specificTag = New OrderedListTag
                    Case "ul"
                        specificTag = New UnOrderedListTag
                    Case "li"
                        specificTag = New ListItemListTag
                    Case "img"
                        specificTag = New ImageTag
                End Select
            End If
            If specificTag IsNot Nothing Then
                ' Copying keeps the opener and tag-name states already gathered, so the specific
                ' tag holds the full sequence.
                For Each state As IDocState In _currentTag.DocStates
                    specificTag.DocStates.Add(state)
                Next
                _currentTag = specificTag
            End If
        End Function
    End Class
End Namespace
