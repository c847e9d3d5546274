''' <summary>
''' A trigger refers to one fact and one rule, each by an id, a long id and a group.
''' </summary>
Public Interface ITrigger
    Inherits IAction 'une action triggerable doit etre interpretable donc donner lieu é une requête du moteur
    Property ID() As String
    Property FactId() As String 'identifiant du fait à tirer
    Property LongFactId() As String
    Property FactGroup() As String
    Property RuleId() As String
    Property LongRuleId() As String
    Property RuleGroup() As String
End Interface
