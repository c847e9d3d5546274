''' <summary>
''' Visiting with this class has no effect on items or nodes. It only carries the progress
''' counters and events that IVisitor requires.
''' </summary>
Public Class OutlineSerializerVisitor
    Implements IVisitor

    Public Event VisitorNavigate As IVisitor.VisitorNavigateEventHandler Implements IVisitor.VisitorNavigate

    '****** Required for the IView pattern in order to notify GUI about the progress of the visitation
    Public Event ProgressChanged As IVisitor.ProgressChangedEventHandler Implements IVisitor.ProgressChanged

    Public Sub Visit(ByVal item As IDataItem) Implements IVisitor.Visit

    End Sub

    Public Sub Visit(ByVal node As IOutlineNode) Implements IVisitor.Visit

    End Sub

    '****** Required for the IView pattern in order to notify GUI about the progress of the visitation
    Private _visitorCounter As Integer
    ''' <summary>
    ''' VisitorCounter and VisitorTotalCount are plain stored values. Nothing in this class
    ''' advances them, so the caller drives any progress reporting.
    ''' </summary>
    Public Property VisitorCounter() As Integer Implements IVisitor.VisitorCounter
        Get
            Return _visitorCounter
        End Get
        Set(ByVal Value As Integer)
            _visitorCounter = Value
        End Set
    End Property

    '****** Required for the IView pattern in order to notify GUI about the progress of the visitation
    Private _visitorTotalCount As Integer
    Public Property VisitorTotalCount() As Integer Implements IVisitor.VisitorTotalCount
        Get
            Return _visitorTotalCount
        End Get
        Set(ByVal Value As Integer)
            _visitorTotalCount = Value
        End Set
    End Property


    Public Sub PopSection(ByVal node As IOutlineNode) Implements IVisitor.PopSection

    End Sub
End Class
