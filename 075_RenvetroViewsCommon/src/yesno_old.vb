''' <summary>
''' Records which of four answers the user chose. Each button's click handler overwrites _result
''' with its matching Result value, so only the most recent click is kept.
''' </summary>
Public Class YesNo_old

    ''' <summary>
    ''' Until a button is clicked, the answer defaults to NoToAll.
    ''' </summary>
    Private _result As Result = YesNo_old.Result.NoToAll
    Sub New()
        MyBase.New()
        ' Assigning the buttons to their WithEvents fields here is what connects the click
        ' handlers below.
        Me.InitializeComponent()
    End Sub

    Enum Result
        Yes
        YesToAll
        No
        NoToAll
    End Enum

    Private Sub YesB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesB.Click
        _result = YesNo_old.Result.Yes

    End Sub

    Private Sub YesAllB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YesAllB.Click
        _result = YesNo_old.Result.YesToAll

    End Sub

    Private Sub NoB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoB.Click
        _result = YesNo_old.Result.No


    End Sub

    Private Sub NoAllB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoAllB.Click
        _result = YesNo_old.Result.NoToAll
    End Sub
End Class
