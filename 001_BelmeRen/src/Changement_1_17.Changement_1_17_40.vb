Imports System.Data.SqlClient
Partial Module Changement_1_17
    ''' <summary>
    ''' Runs both change sets for step 1.17.40, always in this order.
    ''' </summary>
    Private Sub Changement_1_17_40()

		'Ajout de code
		ChangementIxmelix_1_17_40()

		'Ajout de code
		ChangementZenmelia_1_17_40()

	End Sub
End Module
