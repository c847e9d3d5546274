' Builds StyleClass objects from a stream of parsed stylesheet states. A class-name,
' classed-tag-name or style-tag-name state opens a new StyleClass and appends it to Classes. An
' attribute-name state opens a StyleClassAttribute under the current class, and value, delimiter
' and close states are recorded on that attribute. The current class and attribute persist between
' visits, so states must come in order; open-block, start-document and start-fragment states are
' not recorded.
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.StyleClassEntity
Namespace Visitor
    Public Class StyleStateToStyleTagFormationVisitor
        Implements IStyleStateVisitor
        Private _parentClass As StyleClass
        Private _styleAttribute As StyleClassAttribute
        Private _ClassList As List(Of StyleClass)
        Public ReadOnly Property Classes() As List(Of StyleClass)
            Get
                Return _ClassList
            End Get
        End Property
        Public Sub New()
            _ClassList = New List(Of StyleClass)
        End Sub

        Function visitAttributeCloseSequenceState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitAttributeCloseSequenceState
            ' Needs a prior attribute-name state; if there is no current attribute, the Add call
            ' throws NullReferenceException.
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitAttributeListDelimeterState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitAttributeListDelimeterState
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitAttributeNameState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitAttributeNameState
            _styleAttribute = New StyleClassAttribute(state.MatchContent, New List(Of StyleClassAttributeValue))
            ' Attributes with no selector before them, as in inline style text, go into an unnamed
            ' StyleClass that is created here once and reused afterwards.
            If _parentClass Is Nothing Then
                _parentClass = New StyleClass
                _ClassList.Add(_parentClass)
            End If
            _parentClass.Attributes.Add(_styleAttribute)
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitAttributeNameValueDelimeterState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitAttributeNameValueDelimeterState
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitAttributeValueState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitAttributeValueState
            ' Each value state adds its own value, so two value states for one attribute give two
            ' entries.
            _styleAttribute.AttributeValues.Add(New StyleClassAttributeValue(state.MatchContent))
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitClassedTagNameState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitClassedTagNameState
            ' Clearing the attribute keeps later attribute-scoped states from landing on the
            ' previous class's attribute.
            If _styleAttribute IsNot Nothing Then
                _styleAttribute = Nothing
            End If
            _parentClass = New StyleClass
            ' The matched text is kept as is, unlike class names, which lose their dots.
            _parentClass.Name = state.MatchContent
            _ClassList.Add(_parentClass)
            _parentClass.StyleStates.Add(state)
        End Function

        Function visitClassNameState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitClassNameState
            If _styleAttribute IsNot Nothing Then
                _styleAttribute = Nothing
            End If
            _parentClass = New StyleClass
            ' Every dot is removed, so ".a" becomes "a" and ".a.b" becomes "ab".
            _parentClass.Name = state.MatchContent.Replace(".", "")
            _ClassList.Add(_parentClass)
            _parentClass.StyleStates.Add(state)
        End Function

        Function visitCloseAttribueBlockState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitCloseAttribueBlockState
            ' The state is recorded on the last attribute, so a block needs at least one attribute
            ' before its closing state.
            _styleAttribute.StyleStates.Add(state)
        End Function

        Function visitOpenAttributeBlockState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitOpenAttributeBlockState
        End Function

        Function visitStartStyleDocumentState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitStartStyleDocumentState
        End Function

        Function visitStyleTagNameState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitStyleTagNameState
            If _styleAttribute IsNot Nothing Then
                _styleAttribute = Nothing
            End If
            _parentClass = New StyleClass
            _parentClass.Name = state.MatchContent
            _ClassList.Add(_parentClass)
            _parentClass.StyleStates.Add(state)
        End Function

        Function visitStartStyleFragmentState(ByVal state As StyleStateBase) As Boolean Implements IStyleStateVisitor.visitStartStyleFragmentState
        End Function
    End Class
End Namespace
