''' <summary>
''' Sets up a grid with a "Name" column read from index 1 and a second column definition flagged for
''' removal, and it allows row insertion.
''' </summary>
Public Class ForecastLabels
    Inherits GridBase
    Public Overrides Sub Init()
        ColumnSettings = New List(Of Object)
        Dim _ColumnDefinition As New GridBase.ColumnDefinition
        With _ColumnDefinition
            .Index = 1
            .MinimumWidth = 100
            .HeaderText = "Name"
        End With
        ColumnSettings.Add(_ColumnDefinition)

        _ColumnDefinition = New GridBase.ColumnDefinition
        With _ColumnDefinition
            .Remove = True
        End With
        ColumnSettings.Add(_ColumnDefinition)

        Dim _GridDefinition As New GridBase.GridDefinition
        With _GridDefinition
            .Insert = True
        End With
        ' Both settings are assigned first because MyBase.Init builds the grid from them.
        MyBase.GridSettings = _GridDefinition
        MyBase.Init()
    End Sub


End Class
