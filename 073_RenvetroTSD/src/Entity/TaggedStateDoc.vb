' Extends StateDoc so that, after the corpus is parsed into document states starting from
' StartDocumentState, a DocTagInterpreter turns those states into a list of tags using any
' supplied style class definitions. Process runs the two stages in that order. Accept walks the
' resulting tag list and hands each tag to a tag visitor.
#Region " Imports "

Imports Renvetro.TSD.Interfaces

#End Region

Namespace Entity
''' <summary>
''' Processes DocStates in the document and then Inteprets a DocTag Token list.
''' </summary>
Public Class TaggedStateDoc
    Inherits Entity.StateDoc

#Region " Fields "
    ''' <summary>
    ''' Set once Process completes; it is private, so subclasses keep their own flags.
    ''' </summary>
    Private _hasProcessed As Boolean = False
#End Region

#Region " Properties "
  Private _DocTagInterpreter As Interpreter.DocTagInterpreter
    Public ReadOnly Property DocTagInterpreter() As Renvetro.TSD.Interpreter.DocTagInterpreter
        Get
            Return _DocTagInterpreter
        End Get
    End Property

#End Region

#Region " Construction "

    Sub New(ByVal corpus As String, ByVal baseStyle As Entity.DocStyleEntity.DocStyle, ByVal classDefinitions As List(Of Entity.StyleClassEntity.StyleClass))
        MyBase.New(corpus, New DocStateEntity.StartDocumentState(""))
        ' The tag interpreter receives the inherited DocStateInterpreter, read after MyBase.New
        ' returns, together with the caller's class definitions.
        _DocTagInterpreter = New Renvetro.TSD.Interpreter.DocTagInterpreter(DocStateInterpreter, classDefinitions)
    End Sub


    Sub New(ByVal corpus As String)
        MyBase.New(corpus, New DocStateEntity.StartDocumentState(""))
        ' An empty class list is supplied rather than Nothing.
        _DocTagInterpreter = New Renvetro.TSD.Interpreter.DocTagInterpreter(DocStateInterpreter, New List(Of Entity.StyleClassEntity.StyleClass))
    End Sub

#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' Base state processing runs before tag interpretation, matching the constructors, which hand
    ''' the state interpreter to the tag interpreter.
    ''' </summary>
    Public Overrides Sub Process()
        MyBase.Process()
        _DocTagInterpreter.Interpret()
        _hasProcessed = True
    End Sub
    ''' <summary>
    ''' Overridable, but StructuredTagDoc adds an Overloads Accept for tree visitors instead of
    ''' replacing this one; tags are visited in list order.
    ''' </summary>
    Public Overridable Sub Accept(ByVal visitor As IDocTagVisitor)
        For Each tTag As Entity.DocTagEntity.DocTag In _DocTagInterpreter.DocTags
            tTag.Accept(visitor)
        Next
    End Sub

#End Region

End Class
End Namespace
