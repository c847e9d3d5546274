''' <summary>
''' Writes True as 1 and False as 0, as bare text usable in attributes.
''' </summary>
Public Class BooleanWriter : Inherits ToStringWriter

    Public Overrides Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter)
        XmlWriter.WriteString(Convert.ToInt32([Object]).ToString)
    End Sub
End Class
