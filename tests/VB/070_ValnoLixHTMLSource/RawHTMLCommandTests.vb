Imports Renvetro.Data
Imports ValnoLix.HTMLSource
Imports Xunit

Public Class RawHTMLCommandTests

    <Fact>
    Public Sub EditedSourceIsWrittenBackAndMarksTheTopicDirty()
        Dim topic As New TextImagesEmbedded("<P>Old</P>")
        Dim command As New RawHTMLCommand("rawHTMLEditor")
        Dim dirty As Integer = 0
        AddHandler command.MakeDirty, Sub(sender) dirty += 1

        ' The command stays disabled until it has an item to edit.
        Assert.False(command.Enabled())
        command.Item = topic
        Assert.True(command.Enabled())

        ' Source equal to the topic's current HTML changes nothing and raises no MakeDirty;
        ' differing source is written back and raises it once.
        command.Execute("<P>Old</P>")
        Assert.Equal(0, dirty)

        command.Execute("<P>New</P>")
        Assert.Equal("<P>New</P>", topic.Text)
        Assert.Equal(1, dirty)
    End Sub

End Class
