' Runs two change routines in order, the Maxime one first.
Option Explicit On

Partial Public Module Changement_1_13

    ''' <summary>
    ''' Private, so only code inside the Changement_1_13 module can call it.
    ''' </summary>
    Private Sub Changement_1_13_19()

        'déplacé le 23/09/2019
        ChangementMaxime_1_13_19()

        ChangementIxmelix_1_13_19()

    End Sub

End Module
