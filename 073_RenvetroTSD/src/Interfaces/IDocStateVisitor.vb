' Visitor callbacks with one method per kind of scanner state. Each method receives the state
' through the general IDocState interface and returns a Boolean, so a single implementing class
' handles every state kind.
Namespace Interfaces
Public Interface IDocStateVisitor

    Function visitAttributeState(ByVal docState As IDocState) As Boolean

    Function visitCloseTagState(ByVal docState As IDocState) As Boolean

    Function visitContentState(ByVal docState As IDocState) As Boolean

    Function visitEndCloseTagState(ByVal docState As IDocState) As Boolean

    Function visitOpenTagState(ByVal docState As IDocState) As Boolean

    Function visitStartCloseTagState(ByVal docState As IDocState) As Boolean

    Function visitStartDocumentState(ByVal docState As IDocState) As Boolean

    Function visitTagNameState(ByVal docState As IDocState) As Boolean

End Interface
End Namespace
