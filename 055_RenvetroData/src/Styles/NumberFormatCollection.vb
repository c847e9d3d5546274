Option Explicit On
Option Strict On

Imports System.Xml.Serialization

Namespace Styles

    ''' <summary>
    ''' Manages a collection of <see cref="Renvetro.Data.Styles.NumberFormatItem">NumberFormatItem</see> items.
    ''' </summary>
    ''' <remarks></remarks>
    <CLSCompliant(True)> _
    <XmlRoot("NumberFormatCollection")> _
    Public Class NumberFormatCollection

        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, NumberFormatItem)

#Region "Methods"

        ''' <summary>
        ''' Creates a new instance of <see cref="Renvetro.Data.Styles.NumberFormatCollection">NumberFormatCollection</see>.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Overrides the GetKeyForItem virtual method.
        ''' </summary>
        ''' <param name="item">The item for which the key is evaluated.</param>
        ''' <returns>Returns a <see cref="String">String</see> that identifies the key of the specified item.</returns>
        ''' <remarks></remarks>
        Protected Overloads Overrides Function GetKeyForItem(ByVal item As NumberFormatItem) As String
            ' The item's ID is the lookup key. Adding a second item with the same ID throws
            ' ArgumentException. Changing an ID after the item is added leaves the old key in the
            ' lookup table.
            Return item.ID
        End Function

        ''' <summary>
        ''' Deserializes a <see cref="Renvetro.Data.Styles.NumberFormatCollection">NumberFormatCollection</see> from an xml string.
        ''' </summary>
        ''' <param name="serializedData">The xml string that represents a <see cref="Renvetro.Data.Styles.NumberFormatCollection">NumberFormatCollection</see>.</param>
        ''' <remarks></remarks>
        Public Sub Deserialize(ByVal serializedData As String)
            ' This method returns nothing. Any result is applied through the helper, which
            ' receives this instance.
            Dim helper As New XMLSerializerHelper(Of NumberFormatCollection)(Me)
            helper.Deserialize(serializedData)
        End Sub

        ''' <summary>
        ''' Serializes the current <see cref="Renvetro.Data.Styles.NumberFormatCollection">NumberFormatCollection</see> to a xml-formatted string.
        ''' </summary>
        ''' <returns>Returns the xml string that represents the current <see cref="Renvetro.Data.Styles.NumberFormatCollection">NumberFormatCollection</see>.</returns>
        ''' <remarks></remarks>
        Public Function Serialize() As String
            Dim helper As New XMLSerializerHelper(Of NumberFormatCollection)(Me)
            Serialize = helper.Serialize
        End Function

#End Region

    End Class

End Namespace
