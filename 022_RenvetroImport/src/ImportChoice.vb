' Holds which import action is selected, overwrite or add as new, and only accepts a value that
' appears in AllowedChoices. AllowedChoices must be filled before Value is assigned, or every
' assignment throws. The backing value starts as Overwrite without any check, so reading Value
' before any assignment returns Overwrite even if it is not allowed.
Imports System.Collections.Generic

Public Class ImportChoice
    Public Class AllowedChoice
        Public Value As ImportChoiceEnum
        Public ReadOnly Property Name() As String
            Get
                Select Case Value
                    Case ImportChoiceEnum.Overwrite
                        Return "Overwrite"
                    Case ImportChoiceEnum.AddAsNew
                        Return "Add As New"
                    Case Else
                        ' This branch is only reached when Value holds a number outside the two
                        ' enum members, such as a casted integer.
                        Throw New ApplicationException("Value property must be set before Name can be retrieved")
                End Select
            End Get
        End Property

        Public Sub New()

        End Sub

        Public Sub New(ByVal Value As ImportChoiceEnum)
            Me.Value = Value
        End Sub
    End Class
    Public Enum ImportChoiceEnum
        Overwrite
        AddAsNew
    End Enum
    Public AllowedChoices As New List(Of AllowedChoice)
    Private _Value As ImportChoiceEnum

    Public Sub New()

    End Sub

    Public Property Value() As ImportChoiceEnum
        Get
            Return _Value
        End Get
        Set(ByVal value As ImportChoiceEnum)
            Dim AllowedChoice As Boolean
            ' A linear scan, so a duplicate entry in AllowedChoices is harmless; the first match
            ' is enough.
            For Each Choice As AllowedChoice In AllowedChoices
                If Choice.Value = value Then
                    AllowedChoice = True
                    Exit For
                End If
            Next
            If AllowedChoice Then
                _Value = value
            Else
                ' A value missing from AllowedChoices leaves the previous value unchanged.
                Throw New ApplicationException
            End If
        End Set
    End Property
End Class
