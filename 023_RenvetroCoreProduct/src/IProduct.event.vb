Imports Renvetro.Document

Partial Public Class Product

#Region "Document Events"

	''' <summary>
	''' Singleton collection holding the current document context
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overloads Property DocumentContext() As Renvetro.Document.DocumentContext Implements IProduct.DocumentContext
		Get
			Return _DocumentContext
		End Get
		Set(ByVal value As Renvetro.Document.DocumentContext)
			' Assigning here rebinds the WithEvents handlers to the new context and registers
			' it as CurrentDocumentContext.
			_DocumentContext = value
			ServiceLocator.Add("CurrentDocumentContext", _DocumentContext)
		End Set
	End Property

	Public ReadOnly Property Activator() As Renvetro.Core.Activation.IActivator Implements IProduct.Activator
		Get
			' Activation, registration, reports and the other services below are deserialized
			' again on every read.
			Return GetObject(Of Renvetro.Core.Activation.IActivator)("Activation.xml")
		End Get
	End Property

	Public ReadOnly Property Registration() As Renvetro.Core.Registration.IRegistration Implements IProduct.Registration
		Get
			Return GetObject(Of Renvetro.Core.Registration.IRegistration)("Registration.xml")
		End Get
	End Property

	Public ReadOnly Property Reporter() As Renvetro.Core.Reports.IReporter Implements IProduct.Reporter
		Get
			Return GetObject(Of Renvetro.Core.Reports.IReporter)("Reports.xml")
		End Get
	End Property

	''' <summary>
	''' Returns the type that is used to deliver output and refers to printing and other task
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Printer() As Renvetro.Core.Print.IPrinter Implements IProduct.Printer
		Get
			Return GetObject(Of Renvetro.Core.Print.IPrinter)("Print.xml")
		End Get
	End Property

	Public ReadOnly Property Startup As IStartup Implements IProduct.Startup
		Get
			Return GetObject(Of IStartup)("Startup.xml")
		End Get
	End Property

	''' <summary>
	''' Review object improves review ablity of resources
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public ReadOnly Property Review() As Renvetro.Core.Review.IReviewer Implements IProduct.Review
		Get
			Return GetObject(Of Renvetro.Core.Review.IReviewer)("Review.xml")
		End Get
	End Property

	Public ReadOnly Property CommandFactories As CommandFactories Implements IProduct.CommandFactories
		Get
			Return GetObject(Of CommandFactories)("CommandFactories.xml")
		End Get
	End Property

#End Region

#Region "IDisposable Support"
	' To detect redundant calls
	Private disposedValue As Boolean

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				' ResourceSets is only disposed on an explicit Dispose call and never from a
				' finalizer.
				ResourceSets.Dispose() 'Call Dispose instead of setting to nothing

			End If

		End If
		' The flag is set on every path, so repeated calls do nothing.
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		' This stops the finalizer from running after an explicit Dispose.
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
