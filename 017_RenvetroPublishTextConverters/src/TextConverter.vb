Option Explicit On


''' <summary>
''' Converts the input text
''' </summary>
Public MustInherit Class TextConverter

    ''' <summary>
    ''' Converts the input text
    ''' </summary>
    ''' <param name="inputText">The incoming text/html to convert</param>
    ''' <returns>the converted text/html</returns>
    Public MustOverride Function Convert(ByVal inputText As String) As String

    ''' <summary>
    ''' Converts the contents of the input stream and puts them into the output stream
    ''' </summary>
    ''' <param name="inputStream">Input data stream</param>
    ''' <param name="outputStream">Output data stream</param>
    ''' <remarks>
    ''' Supporting this will save having to have the whole input in memory up front
    ''' </remarks>
    Public MustOverride Sub Convert(ByVal inputStream As IO.Stream, ByVal outputStream As IO.Stream)


End Class
