'This class contains data that is passed in an event
<CLSCompliant(True)> _
Public Class NotifyObserverEventArgs
    Inherits System.EventArgs

    'This constructor takes a message that typically consists of the ID or ClassName, PropertyName and/or a Command to invoke 
    'e.g. fwDataFields1.Inet.Name.Set
    Public Sub New( _
     ByVal message As String, ByVal content As Object)

        ' Both values are stored exactly as given. Nothing is checked, so null is accepted for
        ' either.
        Me.Message = message
        Me.Content = content

    End Sub

    'Accessor to read the message in the constructor
    Public Message As String

    'Accessor to read content in the constructor
    Public Content As Object

End Class
