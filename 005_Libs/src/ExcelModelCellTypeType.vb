''' <summary>
''' Three cell value kinds: Texte 0, Nombre 1, DateValidation 2.
''' </summary>
Public Enum ExcelModelCellTypeType
	Texte
	Nombre
	DateValidation
End Enum
