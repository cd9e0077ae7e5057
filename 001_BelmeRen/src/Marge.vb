''' <summary>
''' Holds four optional Double margins, each Nothing unless set; the four-argument constructor takes
''' them in Haut, Droite, Bas, Gauche order, which differs from the property declaration order.
''' </summary>
Public Class Marge
    Public Property Gauche As Nullable(Of Double)
    Public Property Droite As Nullable(Of Double)
    Public Property Haut As Nullable(Of Double)
    Public Property Bas As Nullable(Of Double)

    Public Sub New()

    End Sub

    Public Sub New(ByVal haut As Nullable(Of Double), ByVal droite As Nullable(Of Double), ByVal bas As Nullable(Of Double), ByVal gauche As Nullable(Of Double))
        Me.Haut = haut
        Me.Droite = droite
        Me.Bas = bas
        Me.Gauche = gauche
    End Sub

End Class
