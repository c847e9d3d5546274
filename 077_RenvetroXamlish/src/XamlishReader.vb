' Builds an object graph from an XML element tree. The activator supplies the root object, and
' attributes and child elements are written onto its members through reflection. Nested elements
' go back to the factory, and an IDependencyFactory re-enters GetObject with that same factory.
' GetObject wraps Deserialize, calling Init on hydratable results and resolving markup extensions.
' SetValue converts strings to member types, appends to existing list members and follows dotted
' names into sub-objects. MoveToElement and MoveToItem skip the nodes between items and stop at a
' closing tag, leaving it for the caller to consume.
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Renvetro.Factory
Imports Image = System.Drawing.Image
Imports System.ComponentModel
Imports MemberInfo = System.Reflection.MemberInfo

<DefaultProperty("ActivatorTypename")> _
Public Class XamlishReader
    Implements IDependencyFactory
    ''' <summary>
    ''' Creates the root object on every Deserialize call, which uses it unconditionally. It must be
    ''' set by a constructor or by ActivatorTypename before reading.
    ''' </summary>
    Public Activator As IActivator

#If Not __MonoCS__ Then
    ''' <summary>
    ''' Compiled only when __MonoCS__ is not defined. It leaves Activator unset until
    ''' ActivatorTypename is assigned.
    ''' </summary>
    Public Sub New()
    End Sub
#End If

    Public Sub New(ByVal Activator As IActivator)
        Me.Activator = Activator
    End Sub

    Public Sub New(ByVal Type As Type)
        Activator = New TypeActivator(Type)
    End Sub

    Private _ActivatorTypename As String

    ''' <summary>
    ''' Setting the name replaces Activator with a TypeActivator built from it, so the last
    ''' assignment wins over any activator given to a constructor.
    ''' </summary>
    Public Property ActivatorTypename() As String
        Get
            Return _ActivatorTypename
        End Get
        Set(ByVal Value As String)
            _ActivatorTypename = Value
            Activator = New TypeActivator(Value)
        End Set
    End Property

    ''' <summary>
    ''' Init runs on the deserialized object before markup extensions are resolved. The loop keeps
    ''' resolving while each result is itself an extension, so a chain of extensions is unwrapped
    ''' until a plain value remains. Dependency extensions receive the same factory.
    ''' </summary>
    Public Function GetObject(ByVal Reader As XmlReader, ByVal Factory As IFactory) As Object Implements IDependencyFactory.GetObject
        Dim obj As Object = Deserialize(Reader, Factory)
        If TypeOf obj Is IHydratable Then
            CType(obj, IHydratable).Init()
        End If

        While TypeOf obj Is IMarkupExtension
            If TypeOf obj Is IDependencyMarkupExtension Then
                obj = CType(obj, IDependencyMarkupExtension).ProvideValue(Factory)
            Else
                obj = CType(obj, IMarkupExtension).ProvideValue()
            End If
        End While
        Return obj
    End Function

    Public Function Deserialize(ByVal Reader As XmlReader) As Object
        Return Deserialize(Reader, Nothing)
    End Function

    ''' <summary>
    ''' Reads one element from the reader's current node and leaves the reader past its closing tag,
    ''' or past the element itself if it is empty. Attributes set members on the root, and children
    ''' named Type.Member set that member. Other children go into the root as dictionary entries,
    ''' list items, child controls or the default member, in that order of preference.
    ''' </summary>
    Public Function Deserialize(ByVal Reader As XmlReader, ByVal Factory As IFactory) As Object

        ' Start at the current node.
        MoveToElement(Reader)

        ' Used to recognise property elements. For a root named Button, a child named Button.Text
        ' targets member Text, because firstTypeName.Length + 1 also skips the dot.
        Dim firstTypeName As String = Reader.Name

        Dim firstObject As Object
        ' A dependency activator gets the factory, which is Nothing when reading starts from the
        ' one-argument Deserialize.
        If TypeOf Activator Is IDependencyActivator Then
            firstObject = CType(Activator, IDependencyActivator).GetStartingObject(Factory)
        Else
            firstObject = Activator.GetStartingObject()
        End If

        ' Set attributes for first object.
        Dim IsFoundWinControl As Boolean = False

        ' An Id attribute registers the root in the factory when the factory is an IDictionary,
        ' and then still goes through SetValue like any other attribute. Attributes that name no
        ' member are skipped by catching MemberNotFoundException.
        While Reader.MoveToNextAttribute()
            Try
                Select Case Reader.Name
                    Case "Id"
                        If TypeOf Factory Is IDictionary Then
                            CType(Factory, IDictionary).Add(Reader.Value, firstObject)
                        End If
                End Select
                SetValue(firstObject, Reader.Name, Reader.Value)
            Catch ex As ReflectionHelper.MemberNotFoundException
                ' Ignore members not found.

            End Try
        End While
        ' Returns from the attribute list to the element, so IsEmptyElement and ReadStartElement
        ' act on it. An empty element is consumed with Read, and the root is returned with only
        ' its attributes applied.
        Reader.MoveToElement()
        If Reader.IsEmptyElement Then
            Reader.Read()
            Return firstObject
        End If
        Reader.ReadStartElement()

        ' Each pass handles one child element or text node. The loop ends at the root's closing
        ' tag or at the end of input.
        While MoveToItem(Reader)

            Select Case Reader.NodeType
                Case XmlNodeType.Element

                    ' Set property.
                    If Reader.Name.StartsWith(firstTypeName + ".") Then

                        ' Get Property Name.
                        Dim PropertyName As String = Reader.Name.Substring(firstTypeName.Length + 1)
                        Dim PropertyInfo As MemberInfo = ReflectionHelper.GetMemberInfo(firstObject, PropertyName)

                        ' An empty property element such as <Button.Tag/> sets the member to
                        ' Nothing.
                        If Reader.IsEmptyElement Then

                            SetValue(firstObject, PropertyInfo, Nothing)

                            Reader.Read()
                        Else
                            Reader.ReadStartElement()

                            ' Every value inside a property element is applied in turn. A
                            ' list-typed member receives each item through SetValue's append path,
                            ' while a scalar member ends up with the last one. Bindings attach to
                            ' the member instead of being assigned.
                            While MoveToItem(Reader)
                                Dim ReadObject As Object = GetValue(Reader, Factory, PropertyInfo)

                                If TypeOf ReadObject Is IBinding Then
                                    With CType(ReadObject, IBinding)
                                        .TargetObject = firstObject
                                        .TargetMember = PropertyInfo
                                        .Bind()
                                    End With
                                Else
                                    SetValue(firstObject, PropertyInfo, ReadObject)
                                End If
                            End While

                            ' Consumed only when the reader is on the closing tag, because
                            ' MoveToItem also stops at the end of input.
                            If Reader.NodeType = XmlNodeType.EndElement Then
                                Reader.ReadEndElement()
                            End If
                        End If

                        ' Set key and value.
                    ElseIf TypeOf firstObject Is IDictionary Then
                        With CType(firstObject, IDictionary)
                            Dim Key As Object = Nothing
                            Dim VALUE As Object = Nothing
                            ' With a Key attribute, the whole child element becomes the value and
                            ' the key is the attribute's string. Otherwise the child's own
                            ' children are scanned: a Key element gives the key and any other
                            ' element gives the value, with later elements overwriting earlier
                            ' ones.
                            If Reader.GetAttribute("Key") IsNot Nothing Then
                                Key = Reader.GetAttribute("Key")
                                VALUE = GetElementValue(Reader, Factory)
                            Else
                                Reader.ReadStartElement()
                                While MoveToElement(Reader)
                                    If Reader.Name = "Key" Then
                                        Reader.ReadStartElement()
                                        Key = GetValue(Reader, Factory)

                                    Else
                                        Reader.ReadStartElement()
                                        VALUE = GetValue(Reader, Factory)
                                    End If
                                    If Reader.NodeType = XmlNodeType.EndElement Then
                                        Reader.ReadEndElement()
                                    End If

                                End While
                                ' Consumes the entry element's closing tag, where MoveToElement
                                ' stopped.
                                Reader.ReadEndElement()

                            End If

                            ' IDictionary.Add throws on a key already present, and that exception
                            ' propagates out of Deserialize.
                            .Add(Key, VALUE)
                        End With

                        ' Add to list. IList inherits from ICollection.
                    ElseIf TypeOf firstObject Is IList Then
                        ' Nothing results are dropped. A binding is attached with no member, so
                        ' the list itself is its TargetObject.
                        Dim ReadObject As Object = GetElementValue(Reader, Factory)

                        If ReadObject IsNot Nothing Then
                            If TypeOf ReadObject Is IBinding Then
                                With CType(ReadObject, IBinding)
                                    .TargetObject = firstObject
                                    .TargetMember = Nothing
                                    .Bind()
                                End With

                            Else
                                With CType(firstObject, IList)
                                    .Add(ReadObject)
                                End With
                            End If
                        End If

                    Else
                        ' For any other root, the child becomes the value of the default member,
                        ' which can be Nothing. It is then handled as a binding, added to the
                        ' root's Controls as a child control, or assigned directly.
                        Dim DefaultMember As MemberInfo = ReflectionHelper.GetDefaultMember(firstObject)

                        ' Get Value of Element.
                        Dim innerValue As Object = GetElementValue(Reader, Factory, DefaultMember)
                        If TypeOf innerValue Is IBinding Then
                            With CType(innerValue, IBinding)
                                .TargetObject = firstObject
                                .TargetMember = DefaultMember
                                .Bind()
                            End With

                        ElseIf TypeOf firstObject Is Control And TypeOf innerValue Is Control Then
                            With CType(firstObject, Control)

                                ' Speed up load: http://msdn2.microsoft.com/en-us/library/95yh19zk.aspx
                                If Not IsFoundWinControl Then
                                    .SuspendLayout()
                                    IsFoundWinControl = True
                                End If

                                ' Add to collection.
                                .Controls.Add(CType(innerValue, Control))
                            End With
                        Else
                            ' With no default member, the value is read and then discarded.
                            If DefaultMember IsNot Nothing Then
                                SetValue(firstObject, DefaultMember, innerValue)
                            End If
                        End If
                    End If

                ' Text directly inside the root is appended to a list root or stored in the
                ' default member. It is skipped when there is neither.
                Case XmlNodeType.CDATA, XmlNodeType.Text
                    If TypeOf firstObject Is IList Then
                        CType(firstObject, IList).Add(Reader.ReadString)
                    Else
                        Dim DefaultMember As MemberInfo = ReflectionHelper.GetDefaultMember(firstObject)
                        If DefaultMember IsNot Nothing Then
                            SetValue(firstObject, DefaultMember, Reader.ReadString)
                        Else
                            Reader.Skip()
                        End If
                    End If

            End Select

        End While

        If Reader.NodeType = XmlNodeType.EndElement Then
            Reader.ReadEndElement()
        End If

        ' Pairs with the single SuspendLayout above and is only reached when the root is a
        ' Control.
        If IsFoundWinControl Then
            CType(firstObject, Control).ResumeLayout()
        End If

        Return firstObject

    End Function

    ''' <summary>
    ''' Members typed as XmlNode skip object creation: the element subtree is loaded into a document
    ''' and its root element returned. Clearing XmlResolver stops external resources from being
    ''' fetched. Otherwise the factory builds the object, passing itself along when it is a
    ''' dependency factory so nested elements share it.
    ''' </summary>
    Private Function GetElementValue(ByVal Reader As XmlReader, ByVal Factory As IFactory, Optional ByVal ForMember As MemberInfo = Nothing) As Object

        'need to special case reading of XMLnodes
        'anything that is expecting an XMLnode gets the literal
        'text not marked up
        If ForMember IsNot Nothing AndAlso GetType(XmlNode).IsAssignableFrom(ReflectionHelper.GetMemberType(ForMember)) Then
            Dim doc As New XmlDocument
            doc.XmlResolver = Nothing
            doc.Load(Reader)
            Return doc.DocumentElement
        End If

        'if there is a dependency factory then use it for element
        If TypeOf Factory Is IDependencyFactory Then
            Return CType(Factory, IDependencyFactory).GetObject(Reader, Factory)
        End If

        'default to non dependency behavior
        Return Factory.GetObject(Reader)
    End Function


    ' Reads and returns a string representation of the value starting at Reader (method does not advance the reader).
    Private Function GetValue(ByVal Reader As XmlReader, ByVal Factory As IFactory, Optional ByVal ForMember As MemberInfo = Nothing) As Object
        ' Returns the object for the first child element found before the closing tag, discarding
        ' any text seen before it. Otherwise it returns the joined text of the text and CDATA
        ' nodes. It throws when neither is present, as with <Key></Key>.
        Dim sb As StringBuilder = Nothing

        'This will hold the first element, if one exists
        Dim ReturnObject As Object = Nothing
        Dim ReturnElement As Boolean = False

        While MoveToItem(Reader)
            Select Case Reader.NodeType
                Case XmlNodeType.Element
                    ReturnObject = GetElementValue(Reader, Factory, ForMember)
                    ReturnElement = True
                    Exit While
                Case Else

                    If sb Is Nothing Then
                        sb = New StringBuilder
                    End If
                    sb.Append(Reader.ReadString())
            End Select
        End While

        If ReturnElement Then
            Return ReturnObject
        ElseIf sb IsNot Nothing Then
            Return sb.ToString()
        Else
            Throw New ApplicationException("Reader contains no elements to read")
        End If
    End Function

    ' Transforms Value to the type DestType.
    ' DestType must be a value type, array of bytes, or an image.
    Private Shared Function ConvertValue(ByVal Value As Object, ByVal DestType As Type) As Object
        ' Fallback used after Convert.ChangeType fails. For a Boolean, "1" parses to 1 and gives
        ' True, and "0" gives False. Byte arrays and images are decoded from base64 text, and
        ' anything else throws.
        If GetType(Boolean).IsAssignableFrom(DestType) AndAlso (TypeOf Value Is String) Then
            Return Convert.ToBoolean(Int32.Parse(CType(Value, String)))

        ElseIf GetType(Byte()).IsAssignableFrom(DestType) AndAlso (TypeOf Value Is String) Then
            Return Convert.FromBase64String(CType(Value, String))

        ElseIf GetType(Image).IsAssignableFrom(DestType) AndAlso (TypeOf Value Is String) Then
            Return System.Drawing.Image.FromStream(New MemoryStream(Convert.FromBase64String(CType(Value, String))))

        Else
            Dim sValue As String
            If Not (Value Is Nothing) Then
                sValue = Value.ToString()

            Else
                sValue = "Nothing"
            End If
            Throw New ApplicationException("Cannot convert '" + sValue + "' of type: " + Value.GetType().ToString() + " to: " + DestType.ToString())

        End If
    End Function

    ' Sets the member MemberInfo for Object to the given Value.
    Public Shared Sub SetValue(ByVal [Object] As Object, ByVal MemberInfo As MemberInfo, ByVal Value As Object)
        Dim MemberType As Type = ReflectionHelper.GetMemberType(MemberInfo)

        ' Convert enumeration types so that they can be assigned values.
        If MemberType.IsSubclassOf(GetType([Enum])) Then
            ' Enum members are treated as Int32, so a string such as "2" is converted to the
            ' integer 2 before assignment.
            MemberType = GetType(Int32)
        End If

        ' Nothing, and values already assignable to the member type, are assigned without
        ' conversion.
        If (Value Is Nothing) OrElse MemberType.IsAssignableFrom(Value.GetType()) Then
            ReflectionHelper.SetValue([Object], MemberInfo, Value)
            Return
        End If

        ' A list-typed member that already holds a collection gets the value appended rather than
        ' replaced. A member holding Nothing falls through to conversion.
        If GetType(IList).IsAssignableFrom(MemberType) Then
            Dim Collection As Object = ReflectionHelper.GetValue([Object], MemberInfo)

            If Collection IsNot Nothing Then
                CType(Collection, IList).Add(Value)
                Return
            End If
        End If

        ' Convert.ChangeType handles cases such as strings to numbers. On any failure the special
        ' cases in ConvertValue are tried, and an exception from it propagates.
        Try
            Value = Convert.ChangeType(Value, MemberType)
            ReflectionHelper.SetValue([Object], MemberInfo, Value)
        Catch ex As Exception
            Value = ConvertValue(Value, MemberType)
            ReflectionHelper.SetValue([Object], MemberInfo, Value)
        End Try
    End Sub

    ' Sets the member Name for Object to Value.
    Public Shared Sub SetValue(ByVal [Object] As Object, ByVal Name As String, ByVal Value As Object)
        ' Splitting into at most two parts makes the recursion walk one level at a time.
        ' "Child.Text" reads the Child member's value and sets Text on it, and "A.B.C" recurses
        ' with "B.C".
        Dim sections As String() = Name.Split(New [Char]() {"."c}, 2)

        If sections.Length = 1 Then
            SetValue([Object], ReflectionHelper.GetMemberInfo([Object], Name), Value)
        Else
            SetValue(ReflectionHelper.GetValue([Object], sections(0)), sections(1), Value)
        End If
    End Sub

    Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean
        ' Leaves the reader on the element it finds. It returns False, without consuming anything,
        ' on a closing tag or at the end of input.
        While reader.NodeType <> XmlNodeType.Element
            Select Case reader.NodeType
                Case XmlNodeType.EndElement
                    ' We hit a closing tag without finding an opening tag.
                    Return False

            End Select

            If Not reader.Read() Then
                Return False
            End If
        End While

        Return True
    End Function

    Private Shared Function MoveToItem(ByVal reader As XmlReader) As Boolean
        ' Works like MoveToElement but also stops on text and CDATA nodes, so callers see mixed
        ' content.
        While reader.NodeType <> XmlNodeType.Element AndAlso reader.NodeType <> XmlNodeType.CDATA AndAlso reader.NodeType <> XmlNodeType.Text
            Select Case reader.NodeType
                Case XmlNodeType.EndElement
                    ' We hit a closing tag without finding an opening tag.
                    Return False

                Case Else
                    If Not reader.Read() Then
                        Return False
                    End If
            End Select
        End While
        Return True
    End Function

    ''' <summary>
    ''' Passes Nothing as the factory, so Id attributes are registered nowhere.
    ''' </summary>
    Public Function GetObject(ByVal Reader As XmlReader) As Object Implements IFactory.GetObject
        Return GetObject(Reader, Nothing)
    End Function

End Class
