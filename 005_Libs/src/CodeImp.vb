''' <summary>
''' Four output choices, No through Email, numbered from zero.
''' </summary>
Public Enum CodeImp
	No
	Papier
	Pdf
	Email
End Enum
