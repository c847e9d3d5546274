Imports System.Text
Imports Renvetro.TSD.Interfaces
Namespace Visitor
    ''' <summary>
    ''' Rebuilds markup by appending each state's MatchContent in visit order, with nothing added in
    ''' between.
    ''' </summary>
    Public Class StateToHTMLFormationVisitor
        Implements IDocStateVisitor
        ''' <summary>
        ''' The buffer grows across every visit made to one instance, and nothing in this class
        ''' clears it, so each rebuild needs a new visitor.
        ''' </summary>
        Private _HTML As StringBuilder
        Public Sub New()
            _HTML = New StringBuilder
        End Sub
        ''' <summary>
        ''' Each read builds a new string from all text appended so far, so reading it partway
        ''' through a walk gives only the markup visited up to then.
        ''' </summary>
        Public ReadOnly Property HTML() As String
            Get
                Return _HTML.ToString
            End Get
        End Property

        ''' <summary>
        ''' Every state kind renders the same way, so the output depends only on the order of the
        ''' visits.
        ''' </summary>
        Private Sub RenderState(ByVal docState As IDocState)
            _HTML.Append(docState.MatchContent)
        End Sub

        ''' <summary>
        ''' No return value is assigned, so this and every other visit function returns the Boolean
        ''' default False, whatever the state kind.
        ''' </summary>
        Function visitAttributeState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitAttributeState
            RenderState(docState)
        End Function

        Function visitCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitCloseTagState
            RenderState(docState)
        End Function

        Function visitContentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitContentState
            RenderState(docState)
        End Function

        Function visitEndCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitEndCloseTagState
            RenderState(docState)
        End Function

        Function visitOpenTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitOpenTagState
            RenderState(docState)
        End Function

        Function visitStartCloseTagState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartCloseTagState
            RenderState(docState)
        End Function

        Function visitStartDocumentState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitStartDocumentState
            RenderState(docState)
        End Function

        ''' <summary>
        ''' The tag name's text goes in unchanged, like every other state's, so brackets, spaces and
        ''' quotes appear only if they are part of the states' own MatchContent.
        ''' </summary>
        Function visitTagNameState(ByVal docState As IDocState) As Boolean Implements IDocStateVisitor.visitTagNameState
            RenderState(docState)
        End Function
    End Class
End Namespace
