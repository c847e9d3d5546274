' Adds a third stage to the tagged document pipeline: after the base class turns the corpus into
' states and then into a flat tag list, a DocTreeTagInterpreter builds a tree from tags. The
' constructors wire that interpreter to either a supplied DocTagInterpreter or the one the base
' class exposes, together with a base style. Process runs the base stages and then the tree stage.
' Accept enumerates the tree from its root and hands each component to a tree visitor.
Imports Renvetro.TSD.Constant

Namespace Entity
''' <summary>
''' Processes the Tag tokens into a DOc Tree 
''' </summary>
Public Class StructuredTagDoc
    Inherits Entity.TaggedStateDoc


#Region " Properties "

#End Region

#Region " Fields "

    ''' <summary>
    ''' Set once Process has finished both the base stages and the tree stage. It is separate from
    ''' the base class's private flag of the same name.
    ''' </summary>
    Private _hasProcessed As Boolean = False

    Private _DocTreeTagInterpreter As Interpreter.DocTreeTagInterpreter
    Public ReadOnly Property DocTreeTagInterpreter() As Renvetro.TSD.Interpreter.DocTreeTagInterpreter
        Get
            Return _DocTreeTagInterpreter
        End Get
    End Property


#End Region

#Region " Construction "

    ''' <summary>
    ''' The tree stage reads from the supplied docTagInterpreter rather than from the one the base
    ''' constructor built for this corpus, so the tree reflects whatever tags that interpreter
    ''' holds.
    ''' </summary>
    Sub New(ByVal corpus As String, ByVal baseStyle As Entity.DocStyleEntity.DocStyle, ByVal classDefinitions As List(Of Entity.StyleClassEntity.StyleClass), ByVal docTagInterpreter As Interpreter.DocTagInterpreter)
        MyBase.New(corpus, baseStyle, classDefinitions)
        _DocTreeTagInterpreter = New Renvetro.TSD.Interpreter.DocTreeTagInterpreter(docTagInterpreter, baseStyle)
    End Sub


    ''' <summary>
    ''' The base receives no style classes, and the tree stage gets a fresh default DocStyle.
    ''' </summary>
    Sub New(ByVal corpus As String, ByVal docTagInterpreter As Interpreter.DocTagInterpreter)
        MyBase.New(corpus)
        _DocTreeTagInterpreter = New Renvetro.TSD.Interpreter.DocTreeTagInterpreter(docTagInterpreter, New DocStyleEntity.DocStyle)
    End Sub
    Sub New(ByVal corpus As String)
        MyBase.New(corpus)
        ' DocTagInterpreter here is the inherited property, read after MyBase.New returns, so the
        ' tree stage works from this document's own tag interpreter.
        _DocTreeTagInterpreter = New Renvetro.TSD.Interpreter.DocTreeTagInterpreter(DocTagInterpreter, New DocStyleEntity.DocStyle)
    End Sub

    Sub New(ByVal corpus As String, ByVal styleClass As List(Of Entity.StyleClassEntity.StyleClass))
        MyBase.New(corpus, New DocStyleEntity.DocStyle, styleClass)
        ' Two separate default DocStyle instances are created, one for the base and one for the
        ' tree stage, so changes to one are not seen by the other.
        _DocTreeTagInterpreter = New Renvetro.TSD.Interpreter.DocTreeTagInterpreter(DocTagInterpreter, New DocStyleEntity.DocStyle)
    End Sub

    Sub New(ByVal corpus As String, ByVal docStyle As Entity.DocStyleEntity.DocStyle, ByVal styleClass As List(Of Entity.StyleClassEntity.StyleClass))
        MyBase.New(corpus, docStyle, styleClass)
        ' The same docStyle instance is given to both the base and the tree interpreter.
        _DocTreeTagInterpreter = New Renvetro.TSD.Interpreter.DocTreeTagInterpreter(DocTagInterpreter, docStyle)
    End Sub

#End Region

#Region " Methods and Functions "

    ''' <summary>
    ''' The base stages run first and the tree stage second, so tree interpretation happens only
    ''' after tag interpretation has run.
    ''' </summary>
    Public Overrides Sub Process()
        MyBase.Process()
        _DocTreeTagInterpreter.Interpret()
        _hasProcessed = True
    End Sub

    ''' <summary>
    ''' Declared Overloads, because it takes a tree visitor and sits beside the inherited Accept for
    ''' tag visitors. The root's enumerator is cast to DocComponentEnumerator, and any other
    ''' enumerator type would raise InvalidCastException. Components are visited in the order the
    ''' enumerator yields them.
    ''' </summary>
    Public Overloads Sub Accept(ByVal visitor As Interfaces.IDocTreeTagVisitor)
        Dim tEnumerator As Entity.DocComponentEntity.DocComponentEnumerator.DocComponentEnumerator = CType(_DocTreeTagInterpreter.Root.CreateEnumerator, Entity.DocComponentEntity.DocComponentEnumerator.DocComponentEnumerator)
        While tEnumerator.MoveNext
            tEnumerator.Current.Accept(visitor)
        End While
    End Sub

#End Region

End Class
End Namespace
