' Writes an object's ToString result as bare text; the master writer adds no element around it.
Imports System.Xml

Public Class ToStringWriter
    Implements IObjectWriter

    Public Overridable Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        XmlWriter.WriteString([Object].ToString)
    End Sub
End Class
