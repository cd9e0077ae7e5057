''' <summary>
''' Six print choices; SavePreferedPrintMethode stores their member names as text.
''' </summary>
Public Enum PreferedPrintMethod
       Differe
	Direct
       PDF
	PrintAndEmail
       Preview
       SansPapier
End Enum
