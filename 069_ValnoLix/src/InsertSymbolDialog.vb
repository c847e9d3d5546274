''' <summary>
''' A modal wrapper around the InsertSymbol control. Initialize passes the font families to that
''' control, and the OK and Cancel buttons set DialogResult and close the dialog. Symbol, SymbolFont
''' and GetSymbolHTML then read the label that was selected last, and each returns Nothing when no
''' label was clicked.
''' </summary>
Public Class InsertSymbolDialog

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Call this before the dialog is shown, or the font list stays empty.
    ''' </summary>
    Public Sub Initialize(ByVal fontArray As Array)
        InsertSymbol1.Initialize(fontArray)

    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            If Not InsertSymbol1.curSymbolBox Is Nothing Then
                Return InsertSymbol1.curSymbolBox.Text
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property SymbolFont() As Font
        Get
            If Not InsertSymbol1.curSymbolBox Is Nothing Then
                Return InsertSymbol1.curSymbolBox.Font
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Function GetSymbolHTML() As String
        Return InsertSymbol1.GetSymbolHTML
    End Function


End Class
