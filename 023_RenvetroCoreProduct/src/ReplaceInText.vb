' Markup extension that yields Text with every occurrence of VariableName, "#serial#" unless set
' otherwise, replaced by VariableValue.
Imports System.ComponentModel
Imports Renvetro.Xamlish
<DefaultProperty("Text")>
Public Class ReplaceInText
    Implements IMarkupExtension

    Public Text As String
    Public VariableName As String = "#serial#"
    Public VariableValue As String

    Public Function ProvideValue() As Object Implements IMarkupExtension.ProvideValue

        Return Replace(Text, VariableName, VariableValue)

    End Function
End Class
