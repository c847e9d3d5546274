' Reference-counted progress display. Each Start adds one caller, and the first shows a modeless
' ProgressWindow2 owned by OwnerWindow; each Finish removes one, and the last closes and disposes
' the window. InProgress reflects whether that window exists, and setters push changes to it only
' while it does. StartProgress ignores its range and behaves like Start, and OnCancel finishes one
' caller before raising Cancel.
Partial Public Class Progress
    Implements IProgress

    Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs) Implements IProgress.Cancel
    Public OwnerWindow As IWin32Window

    Private ProgressWindow As ProgressWindow2
    Private ProgressCount As Integer = 0

    Private _Description As String
    Public Property Description() As String Implements IProgress.Description
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
            If InProgress Then
                ' Start does not copy a Description set earlier into a new window, so only values
                ' set while the window is shown reach it.
                ProgressWindow.Status = Value
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public Sub Start() Implements IProgress.Start
        If ProgressWindow Is Nothing Then
            ProgressWindow = New ProgressWindow2
            ProgressWindow.Show(OwnerWindow)
            ProgressWindow.Refresh()
        End If

        ' Counted on every call, so nested Start and Finish pairs share one window. For example,
        ' Start, Start, Finish leaves a count of 1 and the window open.
        ProgressCount += 1
    End Sub

    ''' <summary>
    ''' The incoming value is not stored; setting it only repaints an open window, and the getter
    ''' returns the default 0.
    ''' </summary>
    Public Property Maximum() As Integer Implements IProgress.Maximum
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Integer)
            If InProgress Then
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public Property Minimum() As Integer Implements IProgress.Minimum
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Integer)

            If InProgress Then
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public Property Value() As Integer Implements IProgress.Value
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Integer)

            If InProgress Then
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public Property Title() As String Implements IProgress.Title
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)

            If InProgress Then
                ProgressWindow.Refresh()
            End If
        End Set
    End Property

    Public Property AllowCancel() As Boolean Implements IProgress.AllowCancel
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Private _InProgress As Boolean
    Public ReadOnly Property InProgress() As Boolean Implements IProgress.InProgress
        Get
            Return Not (ProgressWindow Is Nothing)
        End Get
    End Property

    Private Sub OnCancel(ByVal sender As Object, ByVal e As EventArgs)
        ' Finish removes only one count, so the window closes here only when a single caller is
        ' outstanding, yet Cancel is raised either way.
        Finish()
        RaiseEvent Cancel(Me, e)
    End Sub

    Public Sub StartProgress(ByVal StartValue As Integer, ByVal EndValue As Integer) Implements IProgress.StartProgress
        Start()
    End Sub

    ''' <summary>
    ''' Ends one Start; the window closes when the last caller has finished.
    ''' </summary>
    Public Sub Finish() Implements IProgress.Finish
        ' The guard keeps an unmatched Finish from driving the count below zero.
        If ProgressCount > 0 Then ProgressCount -= 1
        If ProgressCount = 0 AndAlso InProgress Then
            ProgressWindow.ForceClose()
            ProgressWindow.Dispose()
            ' Clearing the field makes InProgress false and lets the next Start build a fresh
            ' window.
            ProgressWindow = Nothing
        End If
    End Sub

End Class
