''' <summary>
''' Postal address of a supplier or client of the accounting (GLFournisseurClient).
''' </summary>
Public Class Adress
    Public Property Rue As String
    Public Property App As String
    Public Property Ville As String
    Public Property Province As String
    Public Property CodePostal As String
End Class
