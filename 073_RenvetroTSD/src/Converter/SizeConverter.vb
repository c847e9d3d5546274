' Converts a numeric size between points, pixels, ems, percentages and HTML font size steps,
' returning text with a unit suffix such as "12pt". Each conversion runs in two stages. The source
' value is first turned into pixels, and the pixel value is then turned into the destination unit.
' Two fixed factors and two lookup band tables drive these stages. An unset source or destination,
' or any other case that leaves a negative size, comes back as "0px".
Imports System

#Region "Implements"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Web
#End Region

Namespace Converter

    Public Class SizeConverter

#Region "Enums"

        Public Enum ConversionType
            NotSet = 0
            Point = 1
            Pixel = 2
            Ems = 3
            Percentage = 4
            HTMLDocumentSize = 5
        End Enum

#End Region

#Region "Convert Methods"

        Public Shared Function ConvertTo(ByVal sourceType As ConversionType, ByVal destinationType As ConversionType, ByVal size As Double) As String
            ' conversion(0) is points per pixel and conversion(1) is ems per pixel. Dividing by a
            ' factor gives pixels, and multiplying returns to the unit. Example: 12pt /
            ' 0.749033394 ≈ 16.02px.
            Dim conversion As Double() = {0.749033394, 0.062291811}
            ' -1 marks a size not yet set, so any path that leaves a negative value ends as "0px".
            Dim pixel_size As Double = -1
            Dim converted_size As Double = -1
            Dim returnSize As String

            'Change from Actual Size to the Pixel Size
            Select Case sourceType
                Case ConversionType.Ems
                    pixel_size = size / conversion(1)
                Case ConversionType.HTMLDocumentSize
                    ' Steps 1 to 6 map to fixed pixel sizes, and 7 to 999 all map to 49px. A value
                    ' of 0, a negative value, a value above 999 or a fraction such as 2.5 matches
                    ' no case and keeps -1.
                    Select Case Val(size)
                        Case 1 : pixel_size = 9
                        Case 2 : pixel_size = 14
                        Case 3 : pixel_size = 17
                        Case 4 : pixel_size = 20
                        Case 5 : pixel_size = 25
                        Case 6 : pixel_size = 33
                        Case 7 To 999 : pixel_size = 49
                    End Select
                Case ConversionType.NotSet
                Case ConversionType.Percentage
                    ' A percentage is read as a share of one em, so 100% → 1 / 0.062291811 ≈
                    ' 16.05px.
                    pixel_size = (size / 100) / conversion(1)
                Case ConversionType.Pixel
                    pixel_size = size
                Case ConversionType.Point
                    pixel_size = size / conversion(0)
            End Select

            'Change from Pixel Size to the Actual Size
            Select Case destinationType
                Case ConversionType.Ems
                    converted_size = pixel_size * conversion(1)
                Case ConversionType.HTMLDocumentSize
                    ' The pixel size is rounded to a whole pixel first, so 18.5 gives 3. The first
                    ' matching band wins, so 45 gives 6.
                    Select Case Math.Round(pixel_size)
                        Case 0 To 8 : converted_size = 0
                        Case 9 To 12 : converted_size = 1
                        Case 13 To 15 : converted_size = 2
                        Case 16 To 18 : converted_size = 3
                        Case 19 To 23 : converted_size = 4
                        Case 24 To 29 : converted_size = 5
                        Case 30 To 45 : converted_size = 6
                        Case 45 To 999 : converted_size = 7
                    End Select
                Case ConversionType.NotSet
                Case ConversionType.Percentage
                    ' This gives the percentage of one em. Example: 16px → 16 * 0.062291811 * 100
                    ' ≈ 99.67%.
                    converted_size = pixel_size * conversion(1) * 100
                Case ConversionType.Pixel
                    converted_size = pixel_size
                Case ConversionType.Point
                    ' Example: 16px * 0.749033394 ≈ 11.98pt.
                    converted_size = pixel_size * conversion(0)
            End Select

            If (converted_size < 0) Then
                Return "0px"
            End If

            ' An HTMLDocumentSize destination gets no suffix here, so its result is the plain step
            ' number, such as "3".
            Select Case destinationType
                Case ConversionType.Ems
                    returnSize = "em"
                Case ConversionType.Percentage
                    returnSize = "%"
                Case ConversionType.Pixel
                    returnSize = "px"
                Case ConversionType.Point
                    returnSize = "pt"
            End Select

            ' The Double is joined to the suffix without rounding, so 16px to points gives about
            ' 11.98 followed by "pt".
            Return converted_size & returnSize
        End Function


        Private Shared _ConversionTable As DataTable

#End Region

    End Class

End Namespace
