''' <summary>
''' Three entity kinds fixed as Employer 1, Fournisseur 2, Client 3.
''' </summary>
Public Enum EntityType
	Employer = 1
	Fournisseur = 2
	Client = 3
End Enum
