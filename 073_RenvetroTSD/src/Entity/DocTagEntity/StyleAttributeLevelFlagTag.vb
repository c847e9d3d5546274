' Represents a list level flag as an HTML tag within style handling. The level is stored in the
' base Value with a "level" prefix and read back through a shadowing Value that strips the prefix,
' with level 1 mapped to a fixed marker; AsTagString builds its markup from that value. The
' closed-tag strings come from AttributeValueState constants, and the presentation type is always
' LIST.
Imports Renvetro.TSD.Entity.DocStateEntity
Namespace Entity.DocTagEntity
    <Serializable()> _
    Public Class StyleAttributeLevelFlagTag
        Inherits HTMLTag
        Implements IStyleEntity


        Public Sub New()
            MyBase.New()

            Me.SingletonTag = True
            '' top level in that the only objects that can contain it are the 
            '' surrogate root doc tag and classes
            Me._IsTopLevelGroup = True
        End Sub
        Public Overrides ReadOnly Property TagGroupType() As DocTagGroupType
            Get
                Return DocTagGroupType.Style
            End Get
        End Property

        ''' <summary>
        ''' The name here is AsShortTagString, but callers reach it as AsClosedTagString through
        ''' IStyleEntity.
        ''' </summary>
        Public ReadOnly Property AsShortTagString() As String Implements IStyleEntity.AsClosedTagString
            Get
                Return AttributeValueState.AS_CLOSED_TAG_LEVEL_FLAG_STRING
            End Get
        End Property

        Public ReadOnly Property ReverseAsClosedTagString() As String Implements IStyleEntity.ReverseAsClosedTagString
            Get
                Return AttributeValueState.REVERSE_LEVEL_FLAG_AS_CLOSED_TAG_STRING
            End Get
        End Property


        ''' <summary>
        ''' Overides the property from the entity to provide styling
        ''' specifics attribute levels
        ''' </summary>
        Public Overrides ReadOnly Property AsTagString() As String
            Get
                ' For example, level 2 gives "<2 />", and level 1 gives "<_justY />" once Trim
                ' removes the marker's spaces.
                Return "<" + Value.Trim + " />"
            End Get
        End Property

        ''' <summary>
        ''' This shadows rather than overrides, so code holding an HTMLTag reference sees the raw
        ''' prefixed string.
        ''' </summary>
        Public Shadows Property Value() As String Implements IStyleEntity.Value
            Get
                Dim val As String = MyBase.Value.Replace("level", "")
                If val.Trim = "1" Then
                    Return " _justY "
                End If
                Return val
            End Get
            Set(ByVal Value As String)
                MyBase.Value = "level" + Value
            End Set
        End Property

        Public Property PresentationType() As StyleClassAttributeTagType Implements IStyleEntity.PresentationType
            Get
                Return StyleClassAttributeTagType.LIST
            End Get
            Set(ByVal Value As StyleClassAttributeTagType)
                ' Any assignment fails, because the type cannot change.
                Throw New NotSupportedException


            End Set
        End Property


    End Class
End Namespace
