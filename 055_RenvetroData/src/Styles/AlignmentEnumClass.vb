' Stands in for an enumeration of nine alignment names as string-valued objects. Each shared field
' is a ready-made instance whose Value holds the name, and the XmlText attribute writes that name
' as the element's text. Reading XML back creates new instances through the empty constructor, so
' they are not the same objects as the shared fields.
Option Strict On
Option Explicit On 

Imports System.Xml.Serialization

Namespace Styles

    <CLSCompliant(True)> _
    Public Class AlignmentEnumClass

        ''' <summary>
        ''' Stores the string as given, with no check that it is one of the nine names.
        ''' </summary>
        Sub New(ByVal alignment As String)
            Value = alignment
        End Sub

        ''' <summary>
        ''' Leaves Value as Nothing until the serializer or caller sets it.
        ''' </summary>
        Sub New()
            ' empty constructor for Xml
        End Sub

        <XmlText()> Public Value As String

        ''' <summary>
        ''' These shared fields are not ReadOnly and are reference objects. Compare alignments by
        ''' Value, because a deserialized instance is never the same reference as a shared field.
        ''' </summary>
        Public Shared BottomLeft As AlignmentEnumClass = _
                                 New AlignmentEnumClass("BottomLeft")
        Public Shared BottomCenter As AlignmentEnumClass = _
                                 New AlignmentEnumClass("BottomCenter")
        Public Shared BottomRight As AlignmentEnumClass = _
                                 New AlignmentEnumClass("BottomRight")
        Public Shared MiddleLeft As AlignmentEnumClass = _
                                 New AlignmentEnumClass("MiddleLeft")
        Public Shared MiddleCenter As AlignmentEnumClass = _
                                 New AlignmentEnumClass("MiddleCenter")
        Public Shared MiddleRight As AlignmentEnumClass = _
                                 New AlignmentEnumClass("MiddleRight")
        Public Shared TopLeft As AlignmentEnumClass = _
                                 New AlignmentEnumClass("TopLeft")
        Public Shared TopCenter As AlignmentEnumClass = _
                                 New AlignmentEnumClass("TopCenter")
        Public Shared TopRight As AlignmentEnumClass = _
                                 New AlignmentEnumClass("TopRight")

    End Class

End Namespace
