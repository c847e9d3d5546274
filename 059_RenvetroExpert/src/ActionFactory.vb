' Turns one XML element into an executable action object. Deserialize reads the element and picks
' a type from the element's name in the executing assembly, using a "Tree" variant when the
' element has an Actions child. It then runs XmlSerializer on the element and wires the new
' action's CallService event to the handler given at construction, so the action can later ask the
' services for work. GetActionType is a separate name-to-type lookup under a fixed namespace.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Reflection

Public Class ActionFactory
    Public ActionServiceHandler As ActionServiceHandler


    Public Sub New(ByVal expertModel As ExpertModel, ByVal actionServiceHandler As ActionServiceHandler)
        Me.ActionServiceHandler = actionServiceHandler
    End Sub

    Public Function Deserialize(ByVal reader As XmlReader) As Object

        Dim typeName As String
        Dim myType As Type
        Dim executingAssembly As System.Reflection.Assembly
        Dim serializer As XmlSerializer
        Dim deserializedAction As Action

        Dim returnObject As Object = Nothing

        Dim document As New XmlDocument
        ' ReadOuterXml consumes the whole current element and leaves the reader on the next node,
        ' so each call handles exactly one element.
        document.LoadXml(reader.ReadOuterXml)

        With document.DocumentElement
            Try
                typeName = .Name
                Select Case typeName.ToLower
                    Case "evaluate", "qualifiers"
                        typeName = "ConditionCollection"
                End Select

                executingAssembly = System.Reflection.Assembly.GetExecutingAssembly()
                If .SelectSingleNode("./Actions") IsNot Nothing Then
                    ' The namespace prefix is the simple assembly name, which is the text of
                    ' FullName before its first comma, and the lookup ignores case. Example: a
                    ' CompareFacts element with an Actions child resolves to CompareFactsTree.
                    myType = executingAssembly.GetType(executingAssembly.FullName.Split(","c)(0) & "." & typeName & "Tree", False, True)
                Else
                    myType = executingAssembly.GetType(executingAssembly.FullName.Split(","c)(0) & "." & typeName, False, True)
                End If

                serializer = New XmlSerializer(myType)
                returnObject = serializer.Deserialize(New XmlNodeReader(document.DocumentElement))
                deserializedAction = CType(returnObject, Action)
                AddHandler deserializedAction.CallService, Me.ActionServiceHandler

            Catch e As Exception
            End Try
        End With
        ' Every exception above is caught and ignored. This is Nothing when the type was not found
        ' or deserialization failed, and an object with no handler attached if it was not an
        ' Action.
        Return returnObject
    End Function

    ''' <summary>
    ''' Only the exact name "Evaluate" is mapped directly. Any other name resolves in
    ''' Renvetro.Expert, and Nothing is returned when no type matches.
    ''' </summary>
    Shared Function GetActionType(ByVal typeName As String) As Type
        If typeName = "Evaluate" Then Return GetType(ConditionCollection)
        Dim myType As Type = Nothing
        Dim executingAssembly As System.Reflection.Assembly

        executingAssembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The lookup ignores case, but it uses the fixed Renvetro.Expert namespace rather than the
        ' assembly-name prefix that Deserialize builds.
        myType = executingAssembly.GetType("Renvetro.Expert." & typeName, False, True)
        Return myType
    End Function

End Class
