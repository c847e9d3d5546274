' Writes Visual Basic assertion lines that check a style class, or a list of them, against its
' current name, attribute names and attribute values. Each line is an Assert.IsTrue on a path
' built from the given reference name and ends in CRLF.
Imports System.Collections.Generic
Imports System.Text
Imports Renvetro.TSD.Entity.StyleClassEntity

Public Class StyleClassTestScriptFactory
    Public Shared Function Execute(ByVal referenceName As String, ByVal styleClasses As List(Of StyleClass)) As String
        Dim script As New StringBuilder

        For i As Integer = 0 To styleClasses.Count - 1
            ' Each item is addressed as referenceName(i), so for "classes" the second item's lines
            ' read classes(1).Name and so on. A blank line follows each class because the inner
            ' result already ends in CRLF.
            script.Append(Execute(referenceName + "(" + i.ToString + ")", styleClasses(i)) + vbCrLf)
        Next

        Return script.ToString
    End Function

    Public Shared Function Execute(ByVal referenceName As String, ByVal styleClass As StyleClass) As String
        Dim script As New StringBuilder
        ' Double quotes are stripped from each expected value before it is placed between quotes
        ' in the generated line.
        script.Append("Assert.IsTrue(" + referenceName + ".Name = """ + styleClass.Name.Replace("""", "") + """)" + vbCrLf)

        For i As Integer = 0 To styleClass.Attributes.Count - 1
            script.Append("Assert.IsTrue(" + referenceName + ".Attributes(" + i.ToString + ").Name = """ + styleClass.Attributes(i).Name.Replace("""", "") + """)" + vbCrLf)

            For y As Integer = 0 To styleClass.Attributes(i).AttributeValues.Count - 1
                script.Append("Assert.IsTrue(" + referenceName + ".Attributes(" + i.ToString + ").AttributeValues(" + y.ToString + ").Value = """ + styleClass.Attributes(i).AttributeValues(y).Value.Replace("""", "") + """)" + vbCrLf)
                script.Append("Assert.IsTrue(" + referenceName + ".Attributes(" + i.ToString + ").AttributeValues(" + y.ToString + ").ValueType.ToString() = """ + styleClass.Attributes(i).AttributeValues(y).ValueType.ToString.Replace("""", "") + """)" + vbCrLf)
                script.Append("Assert.IsTrue(" + referenceName + ".Attributes(" + i.ToString + ").AttributeValues(" + y.ToString + ").FirstValue = """ + styleClass.Attributes(i).AttributeValues(y).FirstValue.Replace("""", "") + """)" + vbCrLf)
            Next
        Next

        Return script.ToString
    End Function

End Class
