''' <summary>
''' Writes a Font as Name and Size attributes only, with Size formatted in the current culture;
''' style and unit are not recorded.
''' </summary>
Public Class FontWriter : Implements IObjectWriter
    Public Sub WriteObject(ByVal [Object] As Object, ByVal XmlWriter As System.Xml.XmlWriter) Implements IObjectWriter.WriteObject
        Dim Font As System.Drawing.Font = CType([Object], System.Drawing.Font)
        XmlWriter.WriteAttributeString("Name", Font.FontFamily.Name)
        XmlWriter.WriteAttributeString("Size", Font.Size.ToString)
        Font = Nothing
    End Sub
End Class
