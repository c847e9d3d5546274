''' <summary>
''' Handler signature for service requests raised by actions, carrying CallServiceEventArgs.
''' </summary>
Public Delegate Sub ActionServiceHandler(ByVal sender As Object, ByVal e As Renvetro.Expert.CallServiceEventArgs)
