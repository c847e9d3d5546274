''' <summary>
''' Lists four paste kinds; All comes first, so it is the default value zero.
''' </summary>
Public Enum PasteSpecialTypeEnum
	All
	Formulas
	Values
	Formats
End Enum
