''' <summary>
''' Per-depth row bookkeeping for laying out chart boxes: counts, summed width, start position and
''' last placed box.
''' </summary>
Public Class NodeLevelInfo
    Public Level As Integer
    Public CurrentLeaf As Integer
    Public LastLeafID As String
    Public LeafCount As Integer
    Public HorizontalOrientation As Boolean = True
    Public TotalWidth As Integer
    Public Location As New Rectangle()
    Public BoxSpacing As Integer
End Class
