''' <summary>
''' Single integration option, Vellatix, fixed at one rather than zero.
''' </summary>
Public Enum FinancierIntegrationPossible
	Vellatix = 1
End Enum
