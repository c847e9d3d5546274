' Renders chart nodes through the inherited image rendering; the constructor only forwards the
' provider and section stack.
Imports System.Collections
Imports System.Collections.Generic

Public Class RenderPublishChartNode
    Inherits RenderPublishImageNode


    Public Sub New(ByVal publishProvider As C1PublishProvider, ByVal PublishSectionNodeStack As Stack(Of PublishSectionNode))
        MyBase.New(publishProvider, PublishSectionNodeStack)

    End Sub
End Class
