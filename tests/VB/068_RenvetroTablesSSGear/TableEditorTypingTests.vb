Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Xunit

<Collection("Wizard windows")>
Public Class TableEditorTypingTests

    Private Shared Function Focused(ByVal Parent As Control) As Control
        Return Parent.Controls.Cast(Of Control).Select(Function(c) If(c.Focused, c, Focused(c))).FirstOrDefault(Function(c) c IsNot Nothing)
    End Function

    ' A key typed into the control that has the focus in Window, as the message loop hands it on:
    ' its key-down message and then its character, each offered first to the control's
    ' preprocessing (command keys, dialog keys and mnemonics) and, unless that takes it, sent to it.
    Private Shared Function Types(ByVal Window As Form, ByVal Key As Char) As Boolean
        Dim Target As Control = Focused(Window)
        For Each Sent As Message In {Message.Create(Target.Handle, &H100, New IntPtr(AscW(Char.ToUpper(Key))), IntPtr.Zero), Message.Create(Target.Handle, &H102, New IntPtr(AscW(Key)), IntPtr.Zero)}
            If Target.PreProcessControlMessage(Sent) <> PreProcessControlState.MessageProcessed Then Target.WindowTarget.OnMessage(Sent)
        Next
        Return True
    End Function

    ' On the table page "Sales Forecast", letters typed into a cell go into it (not to
    ' the menu's mnemonics), Tab commits and moves right, Return commits and moves down.
    <Fact>
    Public Sub LettersTypedOnTheTablePageGoIntoTheCells()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim View As SpreadsheetGear.Windows.Forms.WorkbookView = Nothing
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Keys = ("Total" & vbTab & "5" & vbCr).Select(Function(k) New Func(Of Boolean)(Function() Types(Desktop(), k)))
        StartupTests.RunProgram({}, {New Func(Of Boolean)(AddressOf StartupTests.StartsAPlan),
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(0)
                       View = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor, Renvetro.Tables.SSGear.Windows.Forms.TableEditor).WorkbookView
                       View.Focus()
                       View.RangeSelection = View.ActiveWorksheet.Cells("B2")
                       Return True
                   End Function}.Concat(Keys).Concat({
                   Function()
                       ' Checked here, so that a failure closes the windows the keys opened.
                       Assert.Equal(1, Application.OpenForms.Cast(Of Form).Count(Function(f) f.Visible))
                       Assert.Equal("Total", View.ActiveWorksheet.Cells("B2").Text)
                       Assert.Equal(5.0, View.ActiveWorksheet.Cells("C2").Value)
                       Assert.Equal("$C$3", View.RangeSelection.Address)
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo}).ToArray())
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

    ' On "Sales Forecast", Edit > Cut (Ctrl+X) on B3 and Edit > Paste (Ctrl+V) on C3, over
    ' the locked total in C4, move B3's value there; Edit > Undo takes back the paste, then the cut.
    <Fact>
    Public Sub CutAndPasteOnTheTablePageMoveTheValueAndUndoStepsBack()
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
        Dim Desktop = Function() StartupTests.OpenForm(Of Renvetro.Core.Windows.Desktop.Desktop)()
        Dim Clicks = Sub(Name As String) StartupTests.AllControls(Of MenuStrip)(Desktop()).First().Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "EditToolStripMenuItem").DropDownItems(Name & "ToolStripMenuItem").PerformClick()
        StartupTests.RunProgram({}, AddressOf StartupTests.StartsAPlan,
                   Function()
                       If Desktop() Is Nothing Then Return False
                       Dim Tree As TreeView = StartupTests.AllControls(Of Renvetro.Outline.DocumentOutline)(Desktop()).First().Controls.OfType(Of TreeView).First()
                       Tree.SelectedNode = Tree.Nodes(2).Nodes(0)
                       Dim View = CType(CType(Desktop().CurrentView, Renvetro.Core.Editor.EditorPage).Editor, Renvetro.Tables.SSGear.Windows.Forms.TableEditor).WorkbookView
                       Dim Cells = Function() {View.ActiveWorksheet.Cells("B3").Value, View.ActiveWorksheet.Cells("C3").Value}
                       View.Focus()
                       View.RangeSelection = View.ActiveWorksheet.Cells("B3")
                       Clicks("Cut")
                       View.RangeSelection = View.ActiveWorksheet.Cells("C3")
                       Clicks("Paste")
                       Dim Pasted = Cells()
                       Clicks("Undo")
                       Dim Unpasted = Cells()
                       Clicks("Undo")
                       Assert.Equal({Nothing, 20000.0}, Pasted)
                       Assert.Equal({Nothing, 26000.0}, Unpasted)
                       Assert.Equal({20000.0, 26000.0}, Cells())
                       Return StartupTests.Closes()
                   End Function, AddressOf StartupTests.AnswersNo)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Renvetro\Activation", False)
    End Sub

End Class
