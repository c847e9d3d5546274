Imports Renvetro.ServiceLocator

''' <summary>Provides a simple singleton implementation of a ServiceLocator which can be used as an outer, or near outer locator.
''' </summary>
Public Class DefaultServices
	Private Shared Services As IServiceLocator
       ''' <summary>
       ''' Built on the first call and shared by every later call.
       ''' </summary>
       Public Shared Function GetServices() As IServiceLocator
           If Services Is Nothing Then
			Dim ParentServices As New ServiceLocators
               ' Each TypeLocator covers one assembly, found through a type known to live in it.
               ParentServices.Add(New TypeLocator(GetType(ServiceLocator.ServiceLocator).Assembly))
			ParentServices.Add(New TypeLocator(GetType(Factory.Relocator).Assembly))
			ParentServices.Add(New TypeLocator(GetType(Xamlish.XamlishReader).Assembly))
			Services = ParentServices
		End If
		Return Services
       End Function
   End Class
