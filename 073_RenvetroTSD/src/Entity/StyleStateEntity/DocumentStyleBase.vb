' Links the style values of one document style to those of a parent style by walking public fields
' through reflection. Each field of the parent is paired with the same field on the child, and the
' pairing goes down through nested field values.
Imports System.Reflection
Imports Renvetro.TSD.Interfaces

Namespace Entity.StyleStateEntity

    <Serializable()> _
    Public MustInherit Class DocumentStyleBase

        Public Sub SetParent(ByVal docStyle As DocumentStyleBase)
            _SetParent(docStyle, Me)
        End Sub

        Private Sub _SetParent(ByVal parentStyle As Object, ByVal childStyle As Object)
            For Each field As FieldInfo In parentStyle.GetType().GetFields()
                ' Literal (Const) fields are skipped because they hold no per-instance value to
                ' pair.
                If Not field.IsLiteral Then
                    If field.FieldType.BaseType Is GetType(IStyleType) Then
                        CType(field.GetValue(childStyle), IStyleType).SetParent(field.GetValue(parentStyle))
                    Else
                        _SetParent(field.GetValue(parentStyle), field.GetValue(childStyle))
                    End If
                End If
            Next
        End Sub

    End Class

End Namespace
