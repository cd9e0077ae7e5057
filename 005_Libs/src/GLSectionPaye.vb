''' <summary>
''' Three Integer-backed sections with explicit values one, two and three.
''' </summary>
Public Enum GLSectionPaye As Integer
	Benefice = 1
	Autres = 2
	RetenuesEtDroits = 3
End Enum
