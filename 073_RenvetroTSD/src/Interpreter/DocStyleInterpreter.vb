' Turns the states produced by a document state interpreter into style classes. The interpreter is
' either passed in or built from raw style text. Interpret then sends each state once to a
' formation visitor, and Classes reads the classes that visitor collected.
Imports System.Collections.Generic
Imports Renvetro.TSD.Entity
Imports Renvetro.TSD.Entity.StyleStateEntity
Imports Renvetro.TSD.Entity.StyleClassEntity
Imports Renvetro.TSD.Visitor
Imports Renvetro.TSD.Interpreter
Imports Renvetro.TSD.Interfaces
Imports Renvetro.TSD.Collection
Imports System.Text.RegularExpressions

Namespace Interpreter
    Public Class DocStyleInterpreter
        Implements Renvetro.TSD.Interfaces.IInterpreter

        Private _HasInterpreted As Boolean
        Private _DocTags As DocTagCollection 'Returns the DOM compliant ordered set of tags
        Private _DocStateInterpreter As DocStateInterpreter
        Private _visitor As StyleStateToStyleTagFormationVisitor

        Public ReadOnly Property Classes() As List(Of StyleClass)
            Get
                ' _visitor stays Nothing until Interpret runs, so read Classes only after calling
                ' Interpret.
                Return _visitor.Classes
            End Get
        End Property

        Public Sub New(ByVal docStateInterpreter As DocStateInterpreter)
            MyBase.New()

            _DocStateInterpreter = docStateInterpreter
        End Sub

        Public Sub New(ByVal content As String, ByVal isFragment As Boolean)
            MyBase.New()

            ' Squeezes each comma and the whitespace after it to a bare comma before parsing, so
            ' "a,  b" becomes "a,b".
            CleanContent(content)

            Dim startingState As IDocState = New StartStyleDocumentState("")
            ' A fragment starts from the fragment state and anything else starts from the document
            ' state. Both start states get empty text.
            If isFragment Then
                startingState = New StartStyleFragmentState("")
            End If
            Dim stDocument As New StateDoc(content, startingState)

            stDocument.Process()

            _DocStateInterpreter = stDocument.DocStateInterpreter
        End Sub

        Private Sub CleanContent(ByRef content As String)
            Dim reg As New Regex(",[\s]+", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
            content = reg.Replace(content, ",")
        End Sub

        Public ReadOnly Property HasInterpreted() As Boolean Implements IInterpreter.HasInterpreted
            Get
                Return _HasInterpreted
            End Get
        End Property

        Public Function Interpret() As Boolean Implements IInterpreter.Interpret
            Dim ss As StyleStateBase
            If Not _HasInterpreted Then
                _visitor = New StyleStateToStyleTagFormationVisitor
                ' Each state is taken as a StyleStateBase. Exceptions from one state's Accept are
                ' swallowed so that the remaining states are still visited.
                For Each ss In _DocStateInterpreter.DocStates
                    Try
                        ss.Accept(_visitor)
                    Catch e As Exception
                    End Try
                Next
                ' Once this flag is set, later calls do nothing, so the visitor and its classes
                ' are built once per instance.
                _HasInterpreted = True
            End If
        End Function
    End Class
End Namespace
