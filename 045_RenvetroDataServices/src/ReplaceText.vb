' Substitutes #name# placeholders in Text with values from the first data source that knows each
' name; unresolved placeholders stay as written.
Imports Renvetro.Fact
Imports Renvetro.Xamlish
<System.ComponentModel.DefaultProperty("Text")> _
Public Class ReplaceText
    Implements IMarkupExtension
    Public DataSources As List(Of IGetFact)
    Public Text As String

#Region "IMarkupExtension Members"

    Public Function ProvideValue() As Object Implements Xamlish.IMarkupExtension.ProvideValue
        Dim fullText As String = Text
        For Each VariableID As String In GetVariables(Text)
            For Each Source As IGetFact In DataSources
                Dim f As ISimpleFact = Source.GetFact(VariableID)
                If f IsNot Nothing Then
                    ' String.Replace updates every occurrence of the placeholder, and
                    ' Convert.ToString turns a Nothing value into an empty string.
                    fullText = fullText.Replace("#" & VariableID & "#", Convert.ToString(f.Value))
                    Exit For
                End If
            Next
        Next
        Return fullText

    End Function

#End Region
    ''' <summary>
    ''' Example: "Hi #A# and #B#" finds # at 3 and A with length 1, jumps i to 6, then finds B at 12
    ''' and stops at the end; an unpaired trailing # also ends the scan.
    ''' </summary>
    Private Function GetVariables(ByVal Text As String) As ArrayList
        If Text.Contains("#") Then
            Dim vars As New ArrayList
            Dim i As Integer
            While Text.Substring(i).Contains("#")
                i = Text.IndexOf("#", i)
                Dim l As Integer = Text.Substring(i + 1).IndexOf("#")
                If l < 0 Then
                    Exit While
                End If
                vars.Add(Text.Substring(i + 1, l))
                i = i + l + 2
            End While
            Return vars
        End If
        Return New ArrayList
    End Function

End Class
