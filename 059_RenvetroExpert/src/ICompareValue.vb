''' <summary>
''' Value and PropertyName are both plain strings; PropertyName says where Value is taken from.
''' </summary>
Public Interface ICompareValue
    Inherits IAction
    'propriete qui permettra de retourner une valeur pour être comparée par la suite avec
    'la valeur retournée par l'action
    Property Value() As String
    'property qui va permettre par la suite de dire sur quoi s'appuyer pour prendre la valeur regardée
    'valeur: la valeur fait foi
    'propertyname: va exprimer les propriétés de la valeur de la property actionnée qui fait foi
    'id: va exprimer l'id du truc qui fait foi
    Property PropertyName() As String
End Interface
