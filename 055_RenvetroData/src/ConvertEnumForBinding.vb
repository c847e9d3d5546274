''' <summary>
''' Builds a bindable list of display-text/value pairs from the members of an enumeration's type,
''' taking each display text from a resource manager keyed by the member name. The single-argument
''' overload passes Nothing, which selects the project's own resource manager.
''' </summary>
Public Class ConvertEnumForBinding

    Public Shared Function CreateList(ByVal enumeration As System.Enum) As System.Collections.Generic.List(Of EnumerationValue)

        Return CreateList(enumeration, Nothing)

    End Function

    Public Shared Function CreateList(ByVal enumeration As System.Enum, ByVal resourceManager As System.Resources.ResourceManager) As System.Collections.Generic.List(Of EnumerationValue)

        Dim list As New System.Collections.Generic.List(Of EnumerationValue)

        If resourceManager Is Nothing Then
            resourceManager = My.Resources.MyResources.ResourceManager()
        End If

        Dim displayText As String
        Dim enumerationValueAsString As String
        Dim parsedValue As Object

        ' Any exception stops the loop and returns the entries built so far; a Nothing argument,
        ' for example, fails on GetType and yields an empty list.
        Try

            ' is enumeration valid
            Dim enumerationValues() As String = System.Enum.GetNames(enumeration.GetType)

            For Each enumerationValueAsString In enumerationValues

                ' GetString returns Nothing when no resource has this name, so such entries carry
                ' Nothing as their display text.
                displayText = resourceManager.GetString(enumerationValueAsString)

                parsedValue = System.Enum.Parse(enumeration.GetType, enumerationValueAsString)
                list.Add(New EnumerationValue(displayText, parsedValue))

            Next

        Catch ex As System.Exception
        End Try

        Return list

    End Function

    ''' <summary>
    ''' Plain holder for one entry; the parameterless constructor leaves both properties Nothing.
    ''' </summary>
    Public Class EnumerationValue
        Sub New()
        End Sub

        Sub New(ByVal displayText As String, ByVal value As Object)
            Me.DisplayText = displayText
            Me.Value = value
        End Sub

        Dim _displayText As String
        Public Property DisplayText() As String
            Set(ByVal Value As String)
                _displayText = Value
            End Set
            Get
                Return _displayText
            End Get
        End Property

        Dim _value As Object
        Public Property Value() As Object
            Set(ByVal Value As Object)
                _value = Value
            End Set
            Get
                Return _value
            End Get
        End Property
    End Class
End Class
