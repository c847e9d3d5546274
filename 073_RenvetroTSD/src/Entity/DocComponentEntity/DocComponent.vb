' Forms the abstract node of a document component tree. Each node has a parent link, its own child
' list and a style, and it accepts two kinds of visitor. Subclasses supply Accept,
' CreateEnumerator and Style. Clone deep-copies a node through binary serialization.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Renvetro.TSD.Collection
Imports Renvetro.TSD.Constant
Imports Renvetro.TSD.Interfaces

Namespace Entity.DocComponentEntity


    <Serializable()> _
    Public MustInherit Class DocComponent


#Region "Accept Methods"
        Public MustOverride Function Accept(ByVal visitor As IDocComponentVisitor)

        Public MustOverride Function Accept(ByVal vistor As IDocTreeTagVisitor)

#End Region


#Region "Iterator"
        Public MustOverride Function CreateEnumerator() As System.Collections.IEnumerator

#End Region


#Region "Properties"

        ''' <summary>
        ''' Each node starts with its own empty child list, so Children is Nothing only if a caller
        ''' assigns Nothing.
        ''' </summary>
        Private _Children As New DocComponentCollection

        Private _Parent As DocComponent


        ''' <summary>
        ''' Setting Parent does not add the node to the parent's Children, so callers must keep both
        ''' links in step.
        ''' </summary>
        Public Property Parent() As DocComponent
            Get
                Return _Parent
            End Get
            Set(ByVal Value As DocComponent)
                _Parent = Value
            End Set
        End Property



        Public Property Children() As DocComponentCollection
            Get
                Return _Children
            End Get
            Set(ByVal Value As DocComponentCollection)
                _Children = Value
            End Set
        End Property


        Public MustOverride Property Style() As Renvetro.TSD.Entity.DocStyleEntity.DocStyle

#End Region

#Region "Deep Clone Tree"


        Public Function Clone() As DocComponent
            Dim newDocComponent As DocComponent = Nothing


            ' Serialization copies everything reachable from this node, including Parent. Cloning
            ' a child therefore also copies its ancestors and their other children, and every type
            ' reached must be serializable.
            Dim ms As New MemoryStream(5000)
            Dim context As New StreamingContext(StreamingContextStates.Clone)
            Dim bf As New BinaryFormatter(Nothing, context)

            bf.Serialize(ms, Me)
            ms.Seek(0, SeekOrigin.Begin)
            newDocComponent = CType(bf.Deserialize(ms), DocComponent)
            ms.Close()
            Return newDocComponent
        End Function

#End Region

    End Class


End Namespace
