Imports Renvetro.Fact

''' <summary>
''' Three overloads: with no fact, with a single fact, or with a whole fact collection; each takes
''' the handler for service calls.
''' </summary>
Public Interface IEvaluate 'Dans un premtier temps on a pense faire simple mais avec le temps on a pense faire puissant
    'ainsi a t on rajoute toute une serie de méthodes - on a prevu que ca peux être chiant des que la taille d'un projet
    'va grossir - et qu'il faudra trouver des solutions de facilité comme faire appel egalement à l'état globale
    'si on modifie l'architecture de la logique d'evaluation des conditions.
    Function Evaluate(ByVal actionServiceHandler As ActionServiceHandler) As Boolean
    ''' <summary>
    ''' Evaluates against one fact.
    ''' </summary>
    Function Evaluate(ByVal fact As IFact, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
    ''' <summary>
    ''' Evaluates against every fact in the collection.
    ''' </summary>
    Function Evaluate(ByVal facts As IFactCollection, ByVal actionServiceHandler As ActionServiceHandler) As Boolean
End Interface
