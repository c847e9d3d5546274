' Lets an implementer raise GetContextText, passing ContextTextEventArgs to its listeners.
Imports Renvetro.Core.HelpSystem

Public Interface IContextConsumer


    Event GetContextText(ByVal sender As Object, ByVal e As ContextTextEventArgs)

End Interface
