''' <summary>
''' Renderer for org chart nodes: its Execute is empty, so these nodes write nothing and set no
''' LastNodeRendered.
''' </summary>
Public Class RenderPublishOrgChartNode
	Inherits RenderPublishNode
	Public Sub New(ByVal publishProvider As AsposePublishProvider, _
	ByVal PublishSectionNodeStack As Stack(Of Renvetro.Publish.PublishSectionNode))
		MyBase.New(publishProvider, PublishSectionNodeStack)
	End Sub
	Public Overrides Sub Execute(ByVal node As PublishNode)

	End Sub

End Class
