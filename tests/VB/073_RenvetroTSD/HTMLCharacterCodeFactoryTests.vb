Imports Renvetro.TSD
Imports Xunit

Public Class HTMLCharacterCodeFactoryTests

    ' A numeric character reference inside a word becomes its character, and the letters around it
    ' stay.
    <Fact>
    Public Sub ReferenceInAWordKeepsTheWord()
        Assert.Equal("AT&T ", New HTMLCharacterCodeFactory().Process("AT&#38;T "))
    End Sub

End Class
