''' <summary>
''' Six types numbered from one; later members follow sequentially.
''' </summary>
Public Enum TransactionType
	Paiement = 1
	EcritureDeJournal
	Paye
	Encaissement
	Facture
	Depot
End Enum
