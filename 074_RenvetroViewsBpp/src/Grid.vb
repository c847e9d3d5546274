''' <summary>
''' Sets up a grid with a read-only label column and then one column for each index from StartIndex
''' to EndIndex inclusive, so 3 to 5 gives three. Row insertion is turned on only when Insert is
''' set.
''' </summary>
Public Class Grid
    Inherits GridBase

    Public StartIndex As Integer = 3
    Public EndIndex As Integer
    Public RowText As String
    Public Insert As Boolean
    Public Overrides Sub Init()
        ' Raising EndIndex ensures at least one data column, so StartIndex 3 with EndIndex 0 shows
        ' only index 3.
        If StartIndex > EndIndex Then
            EndIndex = StartIndex
        End If
        ColumnSettings = New List(Of Object)
        Dim _ColumnDefinition As New GridBase.ColumnDefinition
        With _ColumnDefinition
            .MinimumWidth = 250
            .ReadOnly = True
            ' The first column takes either RowText as its text or index 1, never both.
            If Not String.IsNullOrEmpty(RowText) Then
                .Text = RowText
            Else
                .Index = 1
            End If
        End With
        ColumnSettings.Add(_ColumnDefinition)


        For Index As Integer = StartIndex To EndIndex

            _ColumnDefinition = New GridBase.ColumnDefinition
            With _ColumnDefinition
                .Index = Index
            End With
            ColumnSettings.Add(_ColumnDefinition)
        Next

        If Insert Then
            Dim _GridDefinition As New GridBase.GridDefinition
            With _GridDefinition
                .Insert = True
            End With
            MyBase.GridSettings = _GridDefinition
        End If
        MyBase.Init()
    End Sub

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Name = "Grid"
        Me.Size = New System.Drawing.Size(150, 36)
        Me.ResumeLayout(False)

    End Sub
End Class
