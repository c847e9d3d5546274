' Visitor contract with one method for each kind of style parsing state, from document and
' fragment starts to tag, class and attribute pieces. Every method takes the state as the shared
' StyleStateBase type and returns a Boolean. An implementation must supply all twelve methods,
' including the delimiter and block open and close states.
Namespace Interfaces
Public Interface IStyleStateVisitor

    Function visitAttributeCloseSequenceState(state As Entity.StyleStateBase) As Boolean
    Function visitAttributeListDelimeterState(state As Entity.StyleStateBase) As Boolean
    Function visitAttributeNameState(state As Entity.StyleStateBase) As Boolean
    Function visitClassedTagNameState(state As Entity.StyleStateBase) As Boolean
    Function visitClassNameState(state As Entity.StyleStateBase) As Boolean
    Function visitCloseAttribueBlockState(state As Entity.StyleStateBase) As Boolean
    Function visitOpenAttributeBlockState(state As Entity.StyleStateBase) As Boolean
    Function visitStartStyleDocumentState(state As Entity.StyleStateBase) As Boolean
    Function visitStartStyleFragmentState(state As Entity.StyleStateBase) As Boolean
    Function visitStyleTagNameState(state As Entity.StyleStateBase) As Boolean
    Function visitAttributeNameValueDelimeterState(state As Entity.StyleStateBase) As Boolean
    Function visitAttributeValueState(state As Entity.StyleStateBase) As Boolean

End Interface
End Namespace
