''' <summary>
''' Replace is 0, the value of an unset field.
''' </summary>
<CLSCompliant(True)> _
Public Enum TableRangeMergeAction
Replace
Add
End Enum


''' <summary>
''' Used as part of filtering columns - useful for lists
''' </summary>
<CLSCompliant(True)> _
Public Enum TableRangeMergeLabelsAction
''' <summary>
''' generally use to update data.  Doesn't change the first column (Labels) but remainder
''' would be added
''' </summary>
IncludeLabels

''' <summary>
''' generally would be used for flash balances reports or trend reports. First column not
''' updated in this mode.  
''' </summary>
ExcludeLabels

''' <summary>
''' LabelsOnly is 2, following IncludeLabels 0 and ExcludeLabels 1.
''' </summary>
LabelsOnly
End Enum
