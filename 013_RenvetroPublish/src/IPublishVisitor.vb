' Extends IVisitor with a settable current PublishSectionNode property.
Imports Renvetro.Data


Public Interface IPublishVisitor
    Inherits IVisitor

    Property CurrentPublishSectionNode() As PublishSectionNode

End Interface
