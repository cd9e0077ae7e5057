''' <summary>
''' Five cheque categories, implicitly numbered zero to four by order.
''' </summary>
Public Enum ChequeType
	Client
	Assureur
	Employer
	Fournisseur
	Finance
End Enum
