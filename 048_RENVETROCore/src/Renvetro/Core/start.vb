' Declares the plain data types a product exposes: templates with a file name, a toolbar item
' hierarchy, a nested group map and a record of product and document properties. Toolbar items
' share Text, Image and Key. Custom items add an action and an Enabled flag that notifies
' listeners through INotifyPropertyChanged, and feature items add a feature reference. SuperGroups
' loads an outer XML list and hands each child to Groups.Load, giving a two-level case-insensitive
' map from key to key to string list.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Xml

Namespace Renvetro.Core

    Public Class Template
        Inherits Collections.DescriptiveItem

        Public Filename As String
    End Class

    Public Class ToolbarList : Inherits List(Of ToolbarItem)

    End Class

    Public MustInherit Class ToolbarItem
        Public Text As String
        Public Image As Image
        Public Key As String
    End Class

    Public Class SeparatorToolbarItem
        Inherits ToolbarItem
    End Class

    Public Class PredefinedToolbarItem
        Inherits ToolbarItem
    End Class

    Public Class CustomToolbarItem
        Inherits ToolbarItem
        Implements ComponentModel.INotifyPropertyChanged

        Private _Enabled As Boolean

        Public Action As Events.IEventHandler(Of EventArgs)

        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                ' PropertyChanged fires only on an actual change, so setting the same value twice
                ' raises it once.
                If _Enabled <> value Then
                    _Enabled = value
                    RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs("Enabled"))
                End If
            End Set
        End Property
        Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    End Class

    Public Class FeatureToolbarItem
        Inherits CustomToolbarItem

        Public Feature As Feature.IFeature


    End Class

    Public Class SuperGroups
        Inherits Dictionary(Of String, Groups)

        Public Sub New()
            MyBase.New(New CaseInsensitiveComparer)
        End Sub

        ''' <summary>
        ''' Consumes the outer list element and its children, leaving the reader past its end tag.
        ''' For &lt;S&gt;&lt;L Key="k"&gt;…&lt;/L&gt;&lt;/S&gt; the result maps "k" to the Groups
        ''' read from that child. A repeated key, ignoring case, makes Add throw ArgumentException.
        ''' </summary>
        Public Shared Function Load(ByVal Reader As XmlReader) As SuperGroups
            Dim GroupList As New SuperGroups

            'Start reading from within groups
            MoveToElement(Reader)
            If Reader.IsEmptyElement Then
                Reader.Read()           'Empty GroupsList has no content or end tag
                Return GroupList
            End If
            Reader.ReadStartElement()   'Move into GroupsList

            While MoveToElement(Reader)
                ' Arguments are evaluated left to right, so the Key attribute is read while the
                ' reader still sits on the child's start tag, before Groups.Load consumes the
                ' child.
                GroupList.Add(Reader.GetAttribute("Key"), Groups.Load(Reader))
            End While

            ' If the stream ran out instead of reaching an end tag, MoveToElement returned False
            ' with no EndElement current, so ReadEndElement is skipped.
            If Reader.NodeType = XmlNodeType.EndElement Then
                Reader.ReadEndElement() 'End of GroupsList
            End If

            'Return groups list
            Return GroupList
        End Function

        ''' <summary>
        ''' Uses the same scan as Groups: it stops on a start tag (True) or an end tag (False), and
        ''' returns False if the stream runs out.
        ''' </summary>
        Private Shared Function MoveToElement(ByVal reader As XmlReader) As Boolean
            With reader
                Do
                    Select Case .NodeType
                        Case XmlNodeType.Element
                            Return True

                        Case XmlNodeType.EndElement
                            Return False
                    End Select
                Loop While .Read()
            End With
        End Function

        Public Class CaseInsensitiveComparer
            Implements IEqualityComparer(Of String)

            Public Overloads Function Equals(ByVal x As String, _
                ByVal y As String) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of String).Equals
                Return String.Equals(x, y, StringComparison.CurrentCultureIgnoreCase)
            End Function

            Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements System.Collections.Generic.IEqualityComparer(Of String).GetHashCode
                Return obj.ToLower.GetHashCode
            End Function
        End Class

    End Class

    ''' <summary>
    ''' Plain fields with no defaults; any field not assigned stays Nothing.
    ''' </summary>
    Public Class Properties
        Public Product As String
        Public Family As String
        Public DocumentName As String
        Public DocumentDescription As String
        Public DocumentExtension As String
        Public Culture As String
        Public ProductName As String
        Public ProductDescription As String
        Public Url As String

        Public OpenFileFilter As String
        Public SaveFileFilter As String
    End Class

End Namespace
