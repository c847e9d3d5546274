' Maps a DocUnit onto the C1Preview Unit type by matching its web unit type to the C1 unit kind of
' the same name. Empty units become "auto", and percentages are built from text such as "50%".
' Every other branch passes the value together with a unit enum. A unit type with no branch
' returns the Unit constructed at the top.
Imports System
Imports System.Web.UI.WebControls
Imports Renvetro.TSD.Entity.DocStyleEntity

Namespace Converter

    Public Class DocUnitConverter

        ''' <summary>
        ''' No As clause is given, so the result is typed Object and callers cast it back to the C1
        ''' unit.
        ''' </summary>
        Public Shared Function ConvertToComponentOneUnit(ByVal docUnit As DocUnit)

            Dim componentOneUnit As New C1.C1Preview.Unit

            ' This check comes first so an empty unit becomes "auto" whatever type it reports.
            If docUnit.IsEmpty = True Then
                componentOneUnit = New C1.C1Preview.Unit("auto")
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Point Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Point)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Pixel Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Pixel)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Pica Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Pica)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Percentage Then
                ' Percentages are passed as text, so a value of 50 becomes the string "50%" for
                ' the Unit to parse.
                componentOneUnit = New C1.C1Preview.Unit(CStr(docUnit.Value) & "%")
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Mm Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Mm)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Inch Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Inch)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Ex Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Ex)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Em Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Em)
                Return componentOneUnit
            End If

            If docUnit.Type = UnitType.Cm Then
                componentOneUnit = New C1.C1Preview.Unit(docUnit.Value, C1.C1Preview.UnitTypeEnum.Cm)
                Return componentOneUnit
            End If

            ' Types without a branch here, such as Ex being absent from none but any other
            ' UnitType value, fall through to the default Unit made at the top.
            Return componentOneUnit

        End Function

    End Class

End Namespace
