' Holds one line definition per box side, each starting black with a zero width. All reads the top
' side and writes all four sides.
Namespace Entity.DocStyleEntity

    <Serializable()> _
    Public Class BorderStyle


        Public Top As LineDefinition = New LineDefinition(System.Drawing.Color.Black, New DocUnit(CStr(0)))

        Public Right As LineDefinition = New LineDefinition(System.Drawing.Color.Black, New DocUnit(CStr(0)))

        Public Left As LineDefinition = New LineDefinition(System.Drawing.Color.Black, New DocUnit(CStr(0)))

        Public Bottom As LineDefinition = New LineDefinition(System.Drawing.Color.Black, New DocUnit(CStr(0)))

        Public Property All() As LineDefinition
            Get
                Return Me.Top
            End Get
            Set(ByVal Value As LineDefinition)
                ' All four sides receive the same LineDefinition instance, so a later change to
                ' one side's colour or width shows on every side.
                Me.Top = Value
                Me.Right = Value
                Me.Left = Value
                Me.Bottom = Value
            End Set
        End Property

    End Class

End Namespace
