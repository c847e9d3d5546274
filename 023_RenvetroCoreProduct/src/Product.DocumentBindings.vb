' Builds the per-document bindings list from DocumentBindings.xml; _DocumentBindings keeps the
' list made in InitDocument until CloseDocument disposes it.
Imports Renvetro.Collections
Imports Renvetro.Fact

Partial Public Class Product

#Region "Context Queries"

	Private _DocumentBindings As System.Collections.ArrayList

	Private ReadOnly Property DocumentBindings() As System.Collections.ArrayList
		Get
			Return GetObject(Of System.Collections.ArrayList)("DocumentBindings.xml")
		End Get
	End Property

#End Region

End Class
