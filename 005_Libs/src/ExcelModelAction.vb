''' <summary>
''' Four model actions, implicitly numbered zero to three by order.
''' </summary>
Public Enum ExcelModelAction
	NouveauClientProposition
	NouvellePropoposition
	NouveauProspectCotation
	NouvelleCotation
End Enum
