Imports NPOI.HSSF.UserModel
Imports Renvetro.Data
Imports Renvetro.Tables.SSGear
Imports Xunit

Public Class XLSDocumentTests

    ' The workbook saved into a folder that does not exist: the caller gets the error, and no
    ' DocumentSaved notice tells the host that the file was written.
    <Fact>
    Public Sub SavingIntoAMissingFolderFailsWithoutASavedNotice()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "XLSDocumentTests-" & Guid.NewGuid().ToString("N") & ".xls")
        Using file As IO.FileStream = IO.File.Create(path)
            Dim book As New HSSFWorkbook
            book.CreateSheet("Sales")
            book.Write(file)
        End Using
        Dim document As New XLSDocument(path)
        Dim saved As Boolean = False
        AddHandler document.DocumentEvent, Sub(sender As Object, e As DocumentEventArgs) saved = saved OrElse e.Action = DocumentAction.DocumentSaved
        Assert.ThrowsAny(Of Exception)(Sub() document.Save(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Plan.xls")))
        Assert.False(saved)
        IO.File.Delete(path)
    End Sub

End Class
