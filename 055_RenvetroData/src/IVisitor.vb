Imports System.ComponentModel
Imports Renvetro.Data.Sections

''' <summary>
''' Visitor over data items and outline nodes. It reports each step into a node through
''' VisitorNavigate, and progress through ProgressChanged as VisitorCounter moves toward
''' VisitorTotalCount.
''' </summary>
<CLSCompliant(True)> _
Public Interface IVisitor
    ''' <summary>
    ''' Accept and handle the data item
    ''' </summary>
    Sub Visit(ByVal item As IDataItem)
    ''' <summary>
    ''' Accept and handle the outline node
    ''' </summary>
    ''' <param name="node">The <code>IOutlineNode</code> to handle</param>
    Sub Visit(ByVal node As IOutlineNode)
    ''' <summary>
    ''' Occurs when the visitor traversing into a new node
    ''' </summary>
    Event VisitorNavigate(ByVal sender As Object, ByVal e As VisitorNavigateEventArgs)
    ''' <summary>
    ''' Total number of the data items and/or outline nodes the visitor will travel 
    ''' </summary>
    Property VisitorTotalCount() As Integer
    ''' <summary>
    ''' Current item/node being visited
    ''' </summary>
    Property VisitorCounter() As Integer
    ''' <summary>
    ''' Occurs when <code>VisitorCounter</code> property changed
    ''' </summary>
    Event ProgressChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.ProgressChangedEventArgs)

    Sub PopSection(ByVal node As IOutlineNode)
End Interface
