' Resolves the object that an XML element describes. It first looks in this Hashtable under the
' element's name, then asks the service locator. If the service found is itself a factory, it
' builds the result from the element's subtree, and a dependency factory also gets this decorator
' so its nested lookups check the same table.
Imports Renvetro.Factory
Imports Renvetro.ServiceLocator
Imports System.Xml

Public Class ContextFactoryDecorator
    Inherits Hashtable
    Implements IFactory

    Public ServiceLocator As IServiceLocator

    Public Sub New(ByVal ServiceLocator As IServiceLocator)
        Me.ServiceLocator = ServiceLocator
    End Sub

    Public Overloads Function GetObject(ByVal Reader As XmlReader) As Object Implements IFactory.GetObject
        MoveToElement(Reader)
        Dim sKey As String = Reader.Name
        ' Stored entries take precedence, and Skip moves the reader past the whole element so the
        ' caller continues at the next sibling.
        If Me.ContainsKey(sKey) Then
            Reader.Skip()
            Return Me.Item(sKey)
        Else
            Dim anObject As Object
            ' The subtree reader stops the nested factory from reading beyond this element, and
            ' Read places it on the element itself.
            Dim aReader As XmlReader = Reader.ReadSubtree
            aReader.Read()
            'Note if we have a design service locator then run it with the current locator as the key to the factory otherwise use the locator as a key
If TypeOf Me.ServiceLocator Is IDependencyServiceLocator Then
	anObject = CType(Me.ServiceLocator, IDependencyServiceLocator).GetService(sKey, Me.ServiceLocator)
Else
	anObject = Me.ServiceLocator.GetService(sKey)
End If
            If anObject Is Nothing Then
                Throw New KeyNotFoundException("Key: '" & sKey & "' not found in Factory")
            Else
	Dim ParamObject As Object
	If TypeOf anObject Is IFactory Then
		If TypeOf anObject Is IDependencyFactory Then
			ParamObject = CType(anObject, IDependencyFactory).GetObject(aReader, Me)
		Else
			ParamObject = CType(anObject, IFactory).GetObject(aReader)
		End If
	Else
		ParamObject = anObject
                End If
                aReader.Close()
                ' Closing the subtree leaves the outer reader at the end of this element, and Read
                ' steps past it.
                Reader.Read()
                Return ParamObject
            End If
        End If
    End Function

    Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean
        Do
            Select Case reader.NodeType
                Case XmlNodeType.Element
                    Return True
                Case XmlNodeType.EndElement
                    Return False
            End Select
        Loop While reader.Read()
    End Function
End Class
